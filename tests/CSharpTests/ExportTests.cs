/*
 * Runs LibraryExportController exports from a copied sample farm into a temporary export folder,
 * then checks the files, metadata files, results and tracked statuses. The constructor walks up
 * from the test assembly to find the sample, copies it, points XPLICA_SHAREPOINT_FARM at the copy
 * and grants an unlimited licence. Dispose undoes each of these steps. Controller gives every test
 * the same base settings and records each Track status. The named collection and the assembly-wide
 * parallelisation setting keep these tests from running beside others that change the same
 * process-wide state.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using Pelvera.Application.Data;
using Pelvera.Application.Logging;
using Pelvera.Windows.Stubs;
using Pelvera.XPlica.FileSystem.Exporting;
using Xunit;

// Part 006's export to the file system on a copy of the stand-in's sample farm, set up the
// way 007's task settings set up LibraryExportController. Run under MONO_IOMAP=all: the engine
// joins paths with backslashes.
[Collection("Process-wide state")]
public class ExportTests : IDisposable
{
	/// <summary>
	/// Sources below the library are built by appending a folder or file path to this root.
	/// </summary>
	const string Library = "http://localhost:47101/Shared Documents";

	readonly string farm = Path.Combine(Path.GetTempPath(), "ExportTestsFarm" + Guid.NewGuid().ToString("N"));
	/// <summary>
	/// The export folder is not created here; Dispose deletes it only if the export made it.
	/// </summary>
	readonly string export = Path.Combine(Path.GetTempPath(), "ExportTests" + Guid.NewGuid().ToString("N"));
	/// <summary>
	/// This value is read before the constructor overwrites the variable, so Dispose can restore
	/// it, including null when it was unset.
	/// </summary>
	readonly string previousFarm = Environment.GetEnvironmentVariable("XPLICA_SHAREPOINT_FARM");
	/// <summary>
	/// Each status is stored as ActionResult and Remarks joined by a space, and the missing-source
	/// test compares the list whole.
	/// </summary>
	readonly List<string> tracked = new List<string>();
	readonly Log log = new Log();

	/// <summary>Keeps what the engine logs, for the messages of failed assertions.</summary>
	class Log : List<string>, IErrorLogWriter
	{
		public string ErrorLogPath { get; set; }
		public string ErrorLogFile { get { return null; } }
		public string ProductName { get; set; }
		public string ProductLongName { get; set; }
		public string Version { get; set; }
		public ArrayList LogHeaders { get; set; }
		public bool WriteToLog(string moduleName, string functionName, string errorLineNo, string errorNo, string description, params object[] errorMessages) { Add(moduleName + "." + functionName + ": " + description); return true; }
		public bool WriteToLog(string moduleName, string functionName, params object[] errorMessages) { Add(moduleName + "." + functionName + ": " + string.Join(" ", errorMessages)); return true; }
		public bool WriteToLog(string moduleName, string functionName, Exception ex) { Add(moduleName + "." + functionName + ": " + ex); return true; }
		public bool WriteToLog(string moduleName, string functionName, string errorMessage) { Add(moduleName + "." + functionName + ": " + errorMessage); return true; }
	}

	public ExportTests()
	{
		// CodeBase, not Location: the runner may run a shadow copy of the assembly.
		string dir = Path.GetDirectoryName(new Uri(typeof(ExportTests).Assembly.CodeBase).LocalPath);
		// The loop climbs one directory at a time until it reaches the folder that holds
		// stubs/SharePoint/SampleFarm.
		while (!Directory.Exists(Path.Combine(dir, "stubs", "SharePoint", "SampleFarm")))
		{
			dir = Path.GetDirectoryName(dir);
		}
		// Each test works on its own copy, so one test's export cannot affect another's source.
		Copy(Path.Combine(dir, "stubs", "SharePoint", "SampleFarm"), farm);
		Environment.SetEnvironmentVariable("XPLICA_SHAREPOINT_FARM", farm);
		// By LicenseInfo's documented values, 0 days means the period does not end and -1 means no
		// file limit. The licence tests replace or revoke this grant.
		LicenseStore.GrantLicenseForTests("Single License", "Single License", "", "Tests", DateTime.Today, 0, -1);
	}

	public void Dispose()
	{
		// Revoking also clears the per-kind exported-file counts that a limited export builds up.
		LicenseStore.RevokeLicenseForTests();
		Environment.SetEnvironmentVariable("XPLICA_SHAREPOINT_FARM", previousFarm);
		Directory.Delete(farm, true);
		if (Directory.Exists(export))
		{
			Directory.Delete(export, true);
		}
	}

	/// <summary>
	/// The copy is recursive: a folder's files first, then each subfolder into a folder of the same
	/// name.
	/// </summary>
	static void Copy(string from, string to)
	{
		Directory.CreateDirectory(to);
		foreach (string file in Directory.GetFiles(from)) File.Copy(file, Path.Combine(to, Path.GetFileName(file)));
		foreach (string dir in Directory.GetDirectories(from)) Copy(dir, Path.Combine(to, Path.GetFileName(dir)));
	}

	/// <summary>
	/// The controller as 007 sets it from a library's and a source's stored settings: files
	/// exported, existing ones overwritten, folder structure kept, no metadata file.
	/// </summary>
	LibraryExportController Controller(string sourceUrl, ExportVersionType versions)
	{
		LibraryExportController controller = new LibraryExportController(log);
		controller.SourceUrl = sourceUrl;
		controller.ExportPath = export;
		controller.ExportPhysicalFile = true;
		controller.OverwriteExisting = true;
		controller.CreateParentFolder = true;
		controller.FolderStructure = FolderStructureType.Exact;
		controller.CreateMetadataFile = false;
		controller.ExportVersion = versions;
		// Version folders are named v plus the version number, for example v1, v2 and v3.
		controller.VersionFolderName = "v";
		controller.Track += status => tracked.Add(status.ActionResult + " " + status.Remarks);
		return controller;
	}

	string Exported(string path)
	{
		// Trailing line feeds are trimmed so comparisons ignore how a sample file ends.
		return File.ReadAllText(Path.Combine(export, path)).TrimEnd('\n');
	}

	/// <summary>The library exported with a metadata file of custom columns in the given format.</summary>
	void ExportMetadata(MetadataFileType format, ExportVersionType versions)
	{
		LibraryExportController controller = Controller(Library, versions);
		controller.CreateMetadataFile = true;
		controller.MetadataFileFormat = format;
		controller.MetadataColumns = MetadataColumnType.CustomColumns;
		Assert.Equal(ExportResult.Complete, controller.Export());
	}

	[Fact]
	public void ExportsALibraryWithItsFoldersAndAllVersions()
	{
		LibraryExportController controller = Controller(Library, ExportVersionType.AllVersions);
		List<int> percentages = new List<int>();
		// A second Track handler runs alongside the one Controller added, collecting only the
		// percentages.
		controller.Track += status => percentages.Add(status.PercentageCompleted);
		ExportResult result = controller.Export();

		Assert.Equal(ExportResult.Complete, result);
		// From the first step of the first pass on, progress stays a percentage.
		Assert.All(percentages, percentage => Assert.InRange(percentage, 0, 100));
		// With AllVersions, each version goes into a v<n> folder inside its file's folder: three
		// for Welcome.txt and two for q1.txt.
		Assert.Equal("Welcome.", Exported("Shared Documents/v1/Welcome.txt"));
		Assert.Equal("Welcome to the site.", Exported("Shared Documents/v2/Welcome.txt"));
		Assert.StartsWith("Welcome to the team site.", Exported("Shared Documents/v3/Welcome.txt"));
		Assert.Equal("Q1 figures.", Exported("Shared Documents/Reports/2024/v1/q1.txt"));
		Assert.Equal("Q1 figures, revised.", Exported("Shared Documents/Reports/2024/v2/q1.txt"));
		Assert.True(File.Exists(Path.Combine(export, "Shared Documents/Reports/v1/Summary.txt")));
		// The library's Forms folder is not exported.
		Assert.False(Directory.Exists(Path.Combine(export, "Shared Documents/Forms")));
	}

	[Fact]
	public void WritesTheMetadataFileAsCsv()
	{
		ExportMetadata(MetadataFileType.CSV, ExportVersionType.LatestVersion);

		// The CSV metadata file is read back through the text driver, taking column names from its
		// first line.
		AdoConnection connection = new AdoConnection("Microsoft.Jet.OLEDB.4.0", "text;HDR=YES;FMT=Delimited", export);
		connection.Open();
		AdoRecordset rows = new AdoRecordset(connection);
		rows.Open("SELECT * FROM [Shared Documents.CSV]");
		// LatestVersion gives one row per file, and the library holds three files.
		Assert.Equal(3, rows.RecordCount);
		Assert.Equal(Library + "/Welcome.txt", rows.Fields["Source URL"]);
		// Version 3 is Welcome.txt's latest version.
		Assert.Equal(3L, rows.Fields["Version ID"]);
		Assert.Equal("Sales", rows.Fields["Department"]);
		Assert.Equal(12.5, rows.Fields["Amount"]);
		// A multi-line value keeps its inner line feed.
		Assert.Equal("First line\nSecond line", rows.Fields["Notes"]);
		connection.Close();
	}

	[Fact]
	public void WritesTheMetadataFileAsMdb()
	{
		ExportMetadata(MetadataFileType.MDB, ExportVersionType.LatestVersion);

		// The single-argument constructor opens the MDB metadata file as a database.
		AdoConnection connection = new AdoConnection(Path.Combine(export, "Shared Documents.MDB"));
		connection.Open();
		AdoRecordset rows = new AdoRecordset(connection);
		rows.Open("SELECT * FROM tblContent");
		Assert.Equal(3, rows.RecordCount);
		Assert.Equal(Library + "/Welcome.txt", rows.Fields["Source URL"]);
		Assert.Equal(12.5, rows.Fields["Amount"]);
		// Pages reads back as long and Reviewed, a yes/no value, as bool.
		Assert.Equal(3L, rows.Fields["Pages"]);
		Assert.Equal(true, rows.Fields["Reviewed"]);
		// 2024-03-01T00:00Z in the web's time zone, +01:00.
		Assert.Equal(new DateTime(2024, 3, 1, 1, 0, 0), rows.Fields["Due Date"]);
		connection.Close();
	}

	[Fact]
	public void WritesTheMetadataFileAsXls()
	{
		ExportMetadata(MetadataFileType.XLS, ExportVersionType.LatestVersion);

		IWorkbook workbook;
		using (FileStream stream = File.OpenRead(Path.Combine(export, "Shared Documents.Xls")))
		{
			workbook = new HSSFWorkbook(stream);
		}
		ISheet sheet = workbook.GetSheet("ContentSheet");
		// LastRowNum counts from 0, so 3 means a header row plus three file rows.
		Assert.Equal(3, sheet.LastRowNum);
		List<string> headers = new List<string>();
		// Header texts are collected in order so cells are found by column name, not by fixed
		// position.
		foreach (ICell cell in sheet.GetRow(0))
		{
			headers.Add(cell.StringCellValue);
		}
		IRow welcome = sheet.GetRow(1);
		Assert.Equal(Library + "/Welcome.txt", welcome.GetCell(headers.IndexOf("Source URL")).StringCellValue);
		Assert.Equal("Sales", welcome.GetCell(headers.IndexOf("Department")).StringCellValue);
		Assert.Equal(12.5, welcome.GetCell(headers.IndexOf("Amount")).NumericCellValue);
		Assert.True(welcome.GetCell(headers.IndexOf("Reviewed")).BooleanCellValue);
		// The date reads back as the same +01:00 local value as in the MDB file.
		Assert.Equal(new DateTime(2024, 3, 1, 1, 0, 0), welcome.GetCell(headers.IndexOf("Due Date")).DateCellValue);
	}

	[Fact]
	public void ListsTheColumnsAndFetchesTheValuesOfAVersion()
	{
		// AllVersions writes a row per version, so the filter must single out version 1 of
		// Welcome.
		ExportMetadata(MetadataFileType.MDB, ExportVersionType.AllVersions);

		AdoConnection connection = new AdoConnection(Path.Combine(export, "Shared Documents.MDB"));
		connection.Open();
		AdoRecordset rows = new AdoRecordset(connection);
		rows.Open("SELECT * FROM tblContent");
		rows.Filter = "[Version ID] = '1' AND [Title] = 'Welcome'";
		Assert.Equal(1, rows.RecordCount);
		Assert.Equal("Draft", rows.Fields["Status"]);
		// Amount is converted to double, which accepts whatever numeric type the column returns.
		Assert.Equal(10.0, Convert.ToDouble(rows.Fields["Amount"]));
		// The destination path is joined with backslashes and ends in that version's v1 folder.
		Assert.EndsWith("v1\\Welcome.txt", (string)rows.Fields["Destination Path"]);
		connection.Close();
	}

	// The rules the jobs rest on.

	[Fact]
	public void LatestVersionExportsTheCurrentFilesWithoutVersionFolders()
	{
		Controller(Library, ExportVersionType.LatestVersion).Export();

		Assert.StartsWith("Welcome to the team site.", Exported("Shared Documents/Welcome.txt"));
		Assert.Equal("Q1 figures, revised.", Exported("Shared Documents/Reports/2024/q1.txt"));
		// LatestVersion writes each file straight into its folder, with no v<n> level.
		Assert.False(Directory.Exists(Path.Combine(export, "Shared Documents/v3")));
	}

	[Fact]
	public void AVersionRangeExportsTheVersionsInsideIt()
	{
		LibraryExportController controller = Controller(Library, ExportVersionType.SpecificVersions);
		// The range 2 to 2 is inclusive and keeps version 2 only. Summary.txt, whose v1 folder
		// appears under AllVersions, has no file written by this export.
		controller.ExportVersionIDStartingFrom = 2;
		controller.ExportVersionIDEndingTo = 2;
		controller.Export();

		Assert.Equal("Welcome to the site.", Exported("Shared Documents/v2/Welcome.txt"));
		Assert.Equal("Q1 figures, revised.", Exported("Shared Documents/Reports/2024/v2/q1.txt"));
		Assert.False(Directory.Exists(Path.Combine(export, "Shared Documents/v1")));
		Assert.False(Directory.Exists(Path.Combine(export, "Shared Documents/v3")));
		Assert.False(Directory.Exists(Path.Combine(export, "Shared Documents/Reports/v1")));
	}

	[Fact]
	public void WithoutTheParentFolderTheContentGoesStraightIntoTheExportPath()
	{
		LibraryExportController controller = Controller(Library + "/Reports", ExportVersionType.LatestVersion);
		// With Reports as the source, turning off the parent folder puts Reports directly in the
		// export path, with no Shared Documents level above it.
		controller.CreateParentFolder = false;
		controller.Export();

		Assert.Equal("Q1 figures, revised.", Exported("Reports/2024/q1.txt"));
		Assert.False(Directory.Exists(Path.Combine(export, "Shared Documents")));
	}

	[Fact]
	public void SynchronisedFilesKeepTheSourceModifiedDate()
	{
		LibraryExportController controller = Controller(Library + "/Welcome.txt", ExportVersionType.LatestVersion);
		controller.EnableSynchronize = true;
		controller.SynchronizeCreatedDate = true;
		controller.SynchronizeModifiedDate = true;
		Assert.Equal(ExportResult.Complete, controller.Export());

		// Linux keeps no settable creation date, so only the modified date can be checked.
		Assert.Equal(new DateTime(2024, 3, 5, 16, 45, 0), File.GetLastWriteTimeUtc(Path.Combine(export, "Shared Documents/Welcome.txt")));
	}

	[Fact]
	public void AnExistingFileIsKeptWhenOverwritingIsOff()
	{
		// A file is placed where the export would write Welcome.txt before the export runs.
		Directory.CreateDirectory(Path.Combine(export, "Shared Documents"));
		File.WriteAllText(Path.Combine(export, "Shared Documents/Welcome.txt"), "mine");
		LibraryExportController controller = Controller(Library + "/Welcome.txt", ExportVersionType.LatestVersion);
		controller.OverwriteExisting = false;
		controller.Export();

		Assert.Equal("mine", Exported("Shared Documents/Welcome.txt"));
		// The skipped file is counted in FilesIgnored.
		Assert.Equal(1, controller.FilesIgnored);
	}

	[Fact]
	public void SourcesOfOneLibraryShareItsMetadataFile()
	{
		LibraryExportController controller = Controller(Library + "/Welcome.txt", ExportVersionType.LatestVersion);
		controller.CreateMetadataFile = true;
		controller.MetadataFileFormat = MetadataFileType.XLS;
		controller.MetadataColumns = MetadataColumnType.AllColumns;
		controller.Export();
		// The same controller exports a second source, the Reports folder, into the metadata file
		// written for Welcome.txt.
		controller.SourceUrl = Library + "/Reports";
		controller.Export();

		using (FileStream stream = File.OpenRead(Path.Combine(export, "Shared Documents.Xls")))
		{
			ISheet sheet = new HSSFWorkbook(stream).GetSheet("ContentSheet");
			// The Reports rows are added after the Welcome row rather than replacing it: three
			// file rows, with q1.txt last at row 3.
			Assert.Equal(3, sheet.LastRowNum);
			Assert.Equal(Library + "/Reports/2024/q1.txt", sheet.GetRow(3).GetCell(0).StringCellValue);
		}
	}

	[Fact]
	public void AnExistingMetadataFileIsReplacedWhenOverwriting()
	{
		ExportMetadata(MetadataFileType.XLS, ExportVersionType.AllVersions);
		// A second controller exporting only latest versions replaces the earlier file, so only
		// three file rows remain instead of the per-version rows.
		ExportMetadata(MetadataFileType.XLS, ExportVersionType.LatestVersion);

		using (FileStream stream = File.OpenRead(Path.Combine(export, "Shared Documents.Xls")))
		{
			Assert.Equal(3, new HSSFWorkbook(stream).GetSheet("ContentSheet").LastRowNum);
		}
	}

	[Fact]
	public void ASourceUrlThatDoesNotExistIsTrackedAsAnError()
	{
		LibraryExportController controller = Controller(Library + "/Missing.txt", ExportVersionType.LatestVersion);
		// A missing item on the farm's server makes OpenSourceConnection return false, while an
		// unknown server throws.
		Assert.False(controller.OpenSourceConnection());

		// The export gives up with CouldntContinue and tracks exactly one status, code -50.
		Assert.Equal(ExportResult.CouldntContinue, controller.Export());
		Assert.Equal(new[] { "-50 An error occurred while connecting to source library." }, tracked);
		// The export folder exists but holds nothing.
		Assert.Empty(Directory.GetFileSystemEntries(export));
	}

	[Fact]
	public void AServerThatDoesNotExistFailsTheConnection()
	{
		// This port differs from the library's, so the connection fails with
		// ConnectionFailedException rather than a false result.
		LibraryExportController controller = Controller("http://localhost:47199/Shared Documents", ExportVersionType.LatestVersion);

		Assert.Throws<ConnectionFailedException>(() => controller.OpenSourceConnection());
	}

	[Fact]
	public void WithoutALicenceTheExportStopsAtTheEvaluationLimit()
	{
		// With no licence held, the evaluation limit stops the export before the first file is
		// written.
		LicenseStore.RevokeLicenseForTests();

		ExportResult result = Controller(Library, ExportVersionType.LatestVersion).Export();

		Assert.Equal(ExportResult.InCompleteByEvalLimit, result);
		Assert.False(File.Exists(Path.Combine(export, "Shared Documents/Welcome.txt")));
	}

	[Fact]
	public void ALicenceLimitStopsTheExportAfterThatManyFiles()
	{
		// This grant replaces the constructor's licence with a limit of 2 files per task kind and
		// resets the counts to zero.
		LicenseStore.GrantLicenseForTests("Evaluation", "Evaluation Copy", "", "Tests", DateTime.Today, 30, 2);

		ExportResult result = Controller(Library, ExportVersionType.LatestVersion).Export();

		Assert.Equal(ExportResult.InCompleteByEvalLimit, result);
		// Exactly two .txt files are written before the limit stops the export.
		Assert.Equal(2, Directory.GetFiles(export, "*.txt", SearchOption.AllDirectories).Length);
	}
}

/*
 * Tests the SQLite-backed connection and recordset classes of the data layer. Each test gets a
 * fresh instance with its own temporary folder. It calls NewDatabase to create the database file,
 * open a connection and run setup SQL in order, then reuses one AdoRecordset by reopening it with
 * new queries. Assertions trace Jet-style SQL through to the values read back, which come back as
 * long for integers, DBNull for nulls and bool for YESNO. The CSV test writes files into the same
 * folder and reads them through a text-driver connection instead of the database.
 */
using System;
using System.IO;
using System.Reflection;
using Pelvera.Application;
using Pelvera.Application.Data;
using Xunit;

// Test classes share process-wide state (the current directory, XPLICA_SHAREPOINT_FARM, the licence).
[assembly: CollectionBehavior(DisableTestParallelization = true)]

// The data layer (004) over SQLite, driven the way the VB and C# callers drive it.
public class DataTests : IDisposable
{
	// The given SQL of 008/ExportManager.vb, 008/TaskRunner.vb and 007/TaskRunner.vb, unchanged.
	const string CreateTasks = "Create Table Tasks ([Task Name] TEXT(255) Constraint Tasks_TaskName_PK Primary Key, [Created On] DATETIME Constraint Tasks_CreatedOn_NN Not NULL, [Last Modified] DATETIME Constraint Tasks_LastModified_NN Not NULL,[Task Type] BYTE)";
	/// <summary>
	/// Sources reference Tasks with On Delete Cascade, and destinations reference sources on the
	/// pair of task name and number, so one delete of a task can empty both tables.
	/// </summary>
	const string CreateSources = "Create table LibrarySourceLists_ToSharePoint ([Task Name] TEXT(255) Constraint LToSP_TaskName_RK References Tasks([Task Name]) On Delete Cascade, [SNo] NUMBER NOT NULL, [Library URL] TEXT(255) NOT NULL, Constraint LToSP_PK Primary Key ([Task Name], [Sno]))";
	const string CreateDestinations = "Create table LibraryDestinationLists_ToSharePoint ([Task Name] TEXT(255), [SNo] NUMBER, [Source SNo] NUMBER, [Destination URL] TEXT(255), [Version Setting] BYTE NOT NULL, [Column Setting] BYTE NOT NULL, [Synchronize Created By] YESNO, [Synchronize Last Modified By] YESNO, [Synchronize Created Date] YESNO, [Synchronize Last Modified Date] YESNO, [Synchronize Comments] YESNO, [User Name Failure Case] NUMBER, Constraint LDToSP_RK Foreign Key ([Task Name], [Source SNo]) References LibrarySourceLists_ToSharePoint([Task Name], [Sno]) On Delete Cascade, Constraint LDToSP_PK Primary Key ([Task Name], [Source SNo], [SNo]))";
	/// <summary>
	/// Adds ten columns in one statement; Remarks is Memo and is expected to keep text, while the
	/// Number counters read back as long.
	/// </summary>
	const string AlterDestinations = "Alter table LibraryDestinationLists_ToSharePoint Add Remarks Memo, [Total Folders] Number, [Total Files] Number, [Total Versions] Number, [Total Size] Number, [Files Created] Number, [Versions Created] Number, [Files Ignored] Number, [Errors] Number, [Uploaded Size] Number";
	/// <summary>
	/// This table has no primary key, so rewriting a row in place cannot rely on a key and must use
	/// the row the recordset already holds.
	/// </summary>
	const string CreateCountLog = "CREATE TABLE ListItemProcessCountLog([Library Index] NUMBER, [Source Index] NUMBER, [Total Size] NUMBER, [Exported Size] NUMBER, [Total Files] INTEGER, [Files Exported] INTEGER, [Total File Versions] INTEGER, [File Versions Exported] INTEGER, [Total Folders] INTEGER, [Folders Created] INTEGER, [Files Ignored] INTEGER, [Files Overwritten] INTEGER, [Total Errors] INTEGER, [Export Result] INTEGER, [Remarks] TEXT(255))";

	/// <summary>
	/// A GUID formatted without hyphens gives each test instance its own folder, so database files
	/// from different tests never meet.
	/// </summary>
	readonly string folder = Path.Combine(Path.GetTempPath(), "DataTests" + Guid.NewGuid().ToString("N"));

	public DataTests()
	{
		Directory.CreateDirectory(folder);
	}

	public void Dispose()
	{
		// The recursive delete removes the database and any CSV files a test wrote along with the
		// folder.
		Directory.Delete(folder, true);
	}

	/// <summary>
	/// The file name is fixed, so a second call in the same test would find the file already there,
	/// which CreateDatabase rejects with IOException.
	/// </summary>
	AdoConnection NewDatabase(params string[] statements)
	{
		string path = Path.Combine(folder, "XPlicaGlobalSettings.mdb");
		PersistanceProvider.CreateDatabase(path);
		AdoConnection connection = new AdoConnection(path);
		// Open signals success with true here, while the failure test expects Open on a missing
		// file to throw AdoConnectionException.
		Assert.True(connection.Open());
		// Statements run in the order given, so each CREATE must come before the ALTER or INSERT
		// that uses its table.
		foreach (string sql in statements)
		{
			connection.Execute(sql);
		}
		return connection;
	}

	/// <summary>
	/// A separate recordset is used so the caller's recordset keeps its own query and position.
	/// </summary>
	static int Count(AdoConnection connection, string sql)
	{
		AdoRecordset recordset = new AdoRecordset(connection);
		recordset.Open(sql);
		return recordset.RecordCount;
	}

	[Fact]
	public void TaskIsSavedReopenedAndEdited()
	{
		// The same value goes into both date columns, so the later edit shows up as a shift of
		// exactly one day in Last Modified alone.
		DateTime created = new DateTime(2024, 1, 5, 10, 30, 0);
		AdoConnection connection = NewDatabase();
		// This checks for the table before creating it; the lower-case name checked afterwards
		// shows table names are expected to match whatever the case.
		Assert.False(connection.IsTableExists("Tasks"));
		connection.Execute(CreateTasks);
		connection.Execute(CreateSources);
		Assert.True(connection.IsTableExists("tasks"));

		// 002/ExportSettings.vb UpdateTasks: AddNew when the task is missing.
		AdoRecordset recordset = new AdoRecordset(connection);
		// An empty result leaves the recordset at EOF, which tells the caller to AddNew instead of
		// editing an existing row.
		Assert.True(recordset.Open("Select * from Tasks where [Task Name]='Task1'"));
		Assert.True(recordset.EOF);
		recordset.AddNew();
		recordset.Fields["Created On"] = created;
		recordset.Fields["Task Name"] = "Task1";
		// An enum value goes into the BYTE column; Tuesday is 2, so after reopening it reads back
		// as 2L.
		recordset.Fields["Task Type"] = DayOfWeek.Tuesday;
		recordset.Fields["Last Modified"] = created;
		recordset.Update();
		// A successful Update takes the recordset out of add mode, so a later Update edits rather
		// than inserts.
		Assert.False(recordset.IsRecordsetModeEditAdd);
		recordset.Close();
		// The condition 1=2 returns no rows but still gives the column set that AddNew fills.
		recordset.Open("Select * from LibrarySourceLists_ToSharePoint where 1=2");
		recordset.AddNew();
		recordset.Fields["Task Name"] = "Task1";
		// Sno differs in case from the declared SNo column and must still resolve to it.
		recordset.Fields["Sno"] = 1;
		recordset.Fields["Library URL"] = "http://server/lib";
		recordset.Update();
		recordset.Close();
		connection.Close();

		// Reopened on the same object; a later save rewrites the current row.
		Assert.True(connection.Open());
		// TASK1 finds the row saved as Task1, so text comparison in WHERE is expected to ignore
		// case.
		recordset.Open("Select * from Tasks where [Task Name]='TASK1'");
		Assert.Equal(2L, recordset.Fields["Task Type"]);
		recordset.Fields["Last Modified"] = created.AddDays(1);
		// With no AddNew pending, Update writes back the current row, which is why the table still
		// holds exactly one row afterwards.
		recordset.Update();
		recordset.Open("Select * from Tasks");
		Assert.Equal(1, recordset.RecordCount);
		// Index 1 is Created On in CreateTasks' column order; it keeps its first value while only
		// Last Modified moved a day.
		Assert.Equal(created, recordset.Fields[1]);
		Assert.Equal(created.AddDays(1), recordset.Fields["Last Modified"]);
		connection.Close();
	}

	[Fact]
	public void JetDialectIsTranslatedAndDeletesCascade()
	{
		// The setup mixes Jet forms the backend must accept: #date# literals, Memo, YESNO and
		// Null. The source insert has four values because the ALTER added Remarks after the three
		// created columns. The destination row names task t, which must match source T if the
		// cascade is to remove it.
		AdoConnection connection = NewDatabase(CreateTasks, CreateSources, CreateDestinations, AlterDestinations,
			"Alter table LibrarySourceLists_ToSharePoint Add Remarks Memo",
			"Insert Into Tasks Values ('T', #01-05-2024#, #01-05-2024#, 1)",
			"Insert Into LibrarySourceLists_ToSharePoint Values ('T', 1, 'http://a', Null)",
			"Insert Into LibraryDestinationLists_ToSharePoint ([Task Name], [SNo], [Source SNo], [Version Setting], [Column Setting]) Values ('t', 1, 1, 0, 0)");

		// 002/ActivityLog.vb: the counters and Remarks added by the ALTER are edited in place; Memo keeps text.
		AdoRecordset recordset = new AdoRecordset(connection);
		recordset.Open("Select * from LibraryDestinationLists_ToSharePoint Where [Source SNo]=1 And [SNo]=1");
		// This Remarks column comes from AlterDestinations, so it lives on the destinations table
		// rather than the sources one.
		recordset.Fields["Remarks"] = "007";
		recordset.Fields["Total Files"] = 4;
		recordset.Update();
		// Requery reruns the query, so the assertions after it read what was stored rather than
		// what was set on the recordset.
		recordset.Requery();
		Assert.Equal("007", recordset.Fields["Remarks"]);
		Assert.Equal(4L, recordset.Fields["Total Files"]);
		// A literal in the same month-day-year form must compare equal to the value stored from
		// the INSERT's literal.
		Assert.Equal(1, Count(connection, "Select * from Tasks where [Created On] = #01-05-2024#"));

		// Deleting the task removes its sources and, through them, its destinations.
		connection.Execute("Delete From Tasks Where [Task Name]='t'");
		Assert.Equal(0, Count(connection, "Select * from LibraryDestinationLists_ToSharePoint"));
		connection.Execute("Insert Into Tasks Values ('U', #01-05-2024#, #01-05-2024#, 1)");
		// Jet's Delete * From form is expected to work like plain Delete From.
		connection.Execute("Delete * From Tasks Where [Task Name] = 'U'");
		Assert.Equal(0, Count(connection, "Select * from Tasks"));
		connection.Close();
	}

	[Fact]
	public void KeylessRowsAreAddedAndRewrittenInPlace()
	{
		AdoConnection connection = NewDatabase(CreateCountLog);
		// 007/TaskRunner.vb: one open recordset; AddNew per library, then its totals rewritten.
		AdoRecordset recordset = new AdoRecordset(connection);
		recordset.Open("SELECT * FROM ListItemProcessCountLog");
		for (int library = 1; library <= 2; library++)
		{
			// One AddNew per library, then three Updates that each rewrite that same new row. Only
			// the last value per library stays: 3 for library 1 and 6 for library 2, so SUM is 9
			// over 2 rows.
			recordset.AddNew();
			recordset.Fields["Library Index"] = library;
			for (int files = 1; files <= 3; files++)
			{
				recordset.Fields["Total Files"] = files * library;
				recordset.Update();
			}
		}
		AdoRecordset sums = new AdoRecordset(connection);
		// Aggregates come back as long, hence 9L and 2L.
		sums.Open("SELECT SUM([Total Files]), COUNT(*) FROM ListItemProcessCountLog");
		Assert.Equal(9L, sums.Fields[0]);
		Assert.Equal(2L, sums.Fields[1]);

		// A row found by a query is rewritten, not another one; C# callers write text by index.
		recordset.Open("SELECT * FROM ListItemProcessCountLog WHERE [Library Index] = 2");
		// Columns count from 0 in CreateCountLog's order, so 14 is Remarks and 4 is Total Files.
		recordset.Fields[14] = "done";
		// The text 7 written to an INTEGER column reads back as the long 7.
		recordset.Fields[4] = "7";
		recordset.Update();
		recordset.Open("SELECT * FROM ListItemProcessCountLog ORDER BY [Library Index]");
		// Library 1's row is first under the ORDER BY and was never given Remarks, so the null
		// comes back as DBNull.Value.
		Assert.Equal(DBNull.Value, recordset.Fields["Remarks"]);
		recordset.MoveNext();
		Assert.Equal("done", recordset.Fields["remarks"]);
		Assert.Equal(7L, recordset.Fields["Total Files"]);
		connection.Close();
	}

	[Fact]
	public void FilterRequeryDatesAndLateBoundMove()
	{
		// TaskHistory is made by the task host; this is the shape 009 reads.
		AdoConnection connection = NewDatabase("Create Table TaskHistory ([Task Name] TEXT(255), [Start Time] DATETIME, [Unread] YESNO, [Unlock] YESNO)");
		// The added ticks give the stored time a fraction of a second, which the later LIKE
		// against a whole-second date text must still match.
		DateTime today = DateTime.Today.AddHours(9).AddTicks(1234567);
		AdoRecordset recordset = new AdoRecordset(connection);
		recordset.Open("SELECT * FROM TaskHistory WHERE 1=2");
		// There are four runs, all with Unlock true: O'Brien today (unread) and yesterday (read),
		// and Other two and thirty days back.
		foreach (object[] run in new[] {
			new object[] { "O'Brien", today, true }, new object[] { "O'Brien", today.AddDays(-1), false },
			new object[] { "Other", today.AddDays(-2), true }, new object[] { "Other", today.AddDays(-30), true } })
		{
			recordset.AddNew();
			recordset.Fields["Task Name"] = run[0];
			recordset.Fields["Start Time"] = run[1];
			recordset.Fields["Unread"] = run[2];
			recordset.Fields["Unlock"] = true;
			recordset.Update();
		}

		// 009/Dialogs/TaskHistoryViewer.vb: runs of the last week, counted per task under a Filter.
		recordset.Open("SELECT * FROM TaskHistory WHERE [Unlock] = TRUE AND [Start Time] >= #" + DateTime.Today.AddDays(-7).ToString("MM-dd-yyyy") + "# ORDER BY [Start Time] DESC");
		Assert.Equal(3, recordset.RecordCount);
		// Text.Quotes turns the name with its apostrophe into a filter literal. The lower-case
		// name still matches O'Brien, and only today's run is also unread, so the count is 1.
		recordset.Filter = "[Task Name] = " + Text.Quotes("o'brien") + " AND [Unread] = true";
		Assert.Equal(1, recordset.RecordCount);
		recordset.Filter = "[Task Name] = " + Text.Quotes("O'Brien");
		// Concatenating the bool false puts the text False into the SQL, and the doubled
		// apostrophe is the SQL escape inside the quoted name.
		connection.Execute("UPDATE TaskHistory SET [Unread] = " + false + " WHERE [Task Name] = 'O''Brien' AND [Start Time] LIKE #" + today.ToString("MM/dd/yyyy HH:mm:ss") + "#");
		// Requery keeps the Filter, so the count is O'Brien's two runs. The first of them,
		// today's, now reads Unread false.
		recordset.Requery();
		Assert.Equal(2, recordset.RecordCount);
		Assert.Equal(false, recordset.Fields["Unread"]);
		// An empty Filter shows the whole result again: 3 rows.
		recordset.Filter = "";
		Assert.Equal(3, recordset.RecordCount);

		// 009/Dialogs/TaskHistoryCleaner.vb: the late bound Move skips the kept runs of this cursor.
		recordset.Open("SELECT * FROM TaskHistory WHERE [Task Name] = 'Other' AND [Start Time] < #" + DateTime.Today.ToString("MM-dd-yyyy") + "# AND [Unlock] = TRUE ORDER BY [Start Time] DESC");
		object history = recordset.GetLateBindingObject();
		// Move 1, called through reflection the way late-bound callers reach it, steps from the
		// first row to the thirty-day-old run. MoveNext then passes the last row, giving EOF.
		history.GetType().InvokeMember("Move", BindingFlags.InvokeMethod, null, history, new object[] { 1 });
		// Only dates are compared, so the time of day and extra ticks do not matter.
		Assert.Equal(today.AddDays(-30).Date, ((DateTime)recordset.Fields["Start Time"]).Date);
		recordset.MoveNext();
		Assert.True(recordset.EOF);
		connection.Close();
	}

	[Fact]
	public void CsvFolderIsQueriedThroughTheTextDriver()
	{
		// The layouts written by 008/TaskRunner.vb + 002/ActivityLog.vb and by 007/TaskRunner.vb.
		File.WriteAllText(Path.Combine(folder, "DetailedActivityLog.CSV"),
			"\"Source Index\", \"Dest Index\", \"Dest Location Index\", \"Item Index\", \"SNo\", \"Version No\", \"Source Path\", \"Destination Path\", \"Size\",  \"Destination Version\", \"Remarks\"\r\n" +
			"1, 2, 1, 10, 1, 0, \"a/ten.doc\", \"b/ten.doc\", \"1.5 KB\", \"1\", \"Failed: the following error occurred while uploading\r\nDenied\"\r\n" +
			"1, 2, 1, 9, 1, 0, \"a/nine.doc\", \"b/nine.doc\", \"2 KB\", \"1\", \"Uploaded\"\r\n" +
			"1, 3, 1, 1, 1, 0, \"x\", \"y\", \"1 KB\", \"1\", \"Other pair\"\r\n");
		// Every value is quoted, and Column Name is empty, which reads back as DBNull.
		File.WriteAllText(Path.Combine(folder, "MetadataActivityLog.csv"),
			"\"Library Index\",\"Source Index\",\"Source\",\"Version ID\",\"Action Name\",\"Column Name\",\"Action Result\",\"Remarks\"\r\n" +
			"\"1\",\"1\",\"s\",\"1\",\"Metadata Column List Generation\",\"\",\"1\",\"first\"\r\n" +
			"\"1\",\"1\",\"s\",\"1\",\"Metadata Column List Generation\",\"\",\"1\",\"last\"\r\n" +
			"\"1\",\"1\",\"s\",\"1\",\"Metadata File Creation\",\"\",\"-501\",\"created\"\r\n");
		// The data row ends with a comma, giving a seventh field that no header names.
		File.WriteAllText(Path.Combine(folder, "ActivityErrors.csv"),
			"\"Library Index\",\"Source Index\",\"Source\",\"Destination\",\"Version ID\",\"Remarks\"\r\n" +
			"1,1,\"s\",\"d\",\"1\",\"boom\",\r\n");

		// Given the Jet provider, text-driver properties with a header row and a folder, the
		// connection reads each CSV file in the folder as a table named by its file name.
		AdoConnection connection = new AdoConnection("Microsoft.Jet.OLEDB.4.0", "text;HDR=Yes;FMT=Delimited", folder);
		Assert.True(connection.Open());
		AdoRecordset recordset = new AdoRecordset(connection);
		// Two rows match Source Index 1 and Dest Index 2. Ordering by Item Index puts 9 before 10
		// although 10 comes first in the file, and numbers read as long.
		recordset.Open("Select * from [DetailedActivityLog.CSV] Where [Source Index]=1 And [Dest Index]=2 Order By [Dest Location Index], [Item Index], [SNo], [Version No]");
		Assert.Equal(2, recordset.RecordCount);
		Assert.Equal(9L, recordset.Fields["Item Index"]);
		recordset.MoveNext();
		// Size stays text because values such as 1.5 KB are not numbers.
		Assert.Equal("1.5 KB", recordset.Fields["Size"]);
		Assert.Equal("Failed: the following error occurred while uploading\r\nDenied", recordset.Fields["Remarks"]);
		recordset.Open("Select * from [DetailedActivityLog.CSV]");
		// The filter narrows the unfiltered table to the single row of destination 3, which
		// becomes the current row.
		recordset.Filter = "[Source Index]=1 And [Dest Index]=3";
		Assert.Equal("Other pair", recordset.Fields["Remarks"]);

		// Without brackets, the dotted file name still works as a table name.
		recordset.Open("SELECT * FROM MetadataActivityLog.csv");
		recordset.Filter = "[Action Name] = 'Metadata Column List Generation' AND [Library Index] = 1";
		// MoveLast moves within the filtered rows only, to the second of the two list-generation
		// rows.
		recordset.MoveLast();
		Assert.Equal("last", recordset.Fields["Remarks"]);
		Assert.Equal(DBNull.Value, recordset.Fields["Column Name"]);
		recordset.Filter = "[Action Name] = 'Metadata File Creation' AND [Library Index] = 1";
		// Changing the Filter makes the first matching row current, and the quoted -501 reads as
		// the long -501.
		Assert.Equal(-501L, recordset.Fields["Action Result"]);

		recordset.Open("SELECT * FROM ActivityErrors.csv");
		Assert.Equal("boom", recordset.Fields[5]);
		// Index 6 is the unnamed trailing field, and reading it throws AdoFieldException.
		Assert.Throws<AdoFieldException>(() => recordset.Fields[6]);
		connection.Close();
	}

	[Fact]
	public void FailuresThrowTheExceptionsCallersCatch()
	{
		// A database file that does not exist makes Open throw rather than return false.
		Assert.Throws<AdoConnectionException>(() => new AdoConnection(Path.Combine(folder, "missing.mdb")).Open());
		AdoConnection connection = NewDatabase(CreateTasks);
		// CreateDatabase rejects the file NewDatabase has just made.
		Assert.Throws<IOException>(() => PersistanceProvider.CreateDatabase(Path.Combine(folder, "XPlicaGlobalSettings.mdb")));
		// Creating the Tasks table twice fails, and Execute surfaces this as
		// AdoConnectionException.
		Assert.Throws<AdoConnectionException>(() => connection.Execute(CreateTasks));

		AdoRecordset recordset = new AdoRecordset(connection);
		// An unknown table fails at Open itself.
		Assert.Throws<AdoRecordsetException>(() => recordset.Open("Select * from NoSuchTable"));
		recordset.Open("Select * from Tasks");
		// 002/ExportSettings.vb reads without checking EOF and relies on the exception.
		Assert.Throws<AdoFieldException>(() => recordset.Fields["Task Name"]);
		// MoveNext on an empty result, already at EOF, throws too.
		Assert.Throws<AdoRecordsetException>(() => recordset.MoveNext());
		recordset.AddNew();
		// An unknown field name throws even in add mode.
		Assert.Throws<AdoFieldException>(() => recordset.Fields["No Such Field"] = 1);
		recordset.Fields["Task Name"] = "T";
		// Update fails because Created On and Last Modified are Not NULL and were left unset.
		Assert.Throws<AdoRecordsetException>(() => recordset.Update());
		recordset.Open("Select Count(*) from Tasks");
		// The result of an aggregate query cannot take new rows.
		Assert.Throws<AdoRecordsetException>(() => recordset.AddNew());
		connection.Close();
		// After Close, IsTableExists throws instead of answering false.
		Assert.Throws<AdoConnectionException>(() => connection.IsTableExists("Tasks"));
	}
}

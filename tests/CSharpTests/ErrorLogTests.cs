/*
 * Tests the error log writer obtained from ErrorLogger. NewWriter fills every property the header
 * needs and points the log at a per-instance temporary folder, which writing the first entry
 * creates. Writers with an identical header append to the same file, while a changed version
 * starts the file over.
 */
using System;
using System.Collections;
using System.IO;
using System.Linq;
using Pelvera.Application.Logging;
using Xunit;

// The error log of 004: <ErrorLogPath>/<ProductName>ErrorLog.txt, a header block, then one line per entry.
public class ErrorLogTests : IDisposable
{
	/// <summary>
	/// The folder is not created here; Dispose removes it together with the log.
	/// </summary>
	readonly string folder = Path.Combine(Path.GetTempPath(), "ErrorLogTests" + Guid.NewGuid().ToString("N"));

	public void Dispose()
	{
		Directory.Delete(folder, true);
	}

	IErrorLogWriter NewWriter(string version)
	{
		IErrorLogWriter writer = ErrorLogger.CreateErrorLogWriter();
		writer.ProductName = "XPlica";
		writer.ProductLongName = "XPlica Exporter";
		writer.Version = version;
		writer.LogHeaders = new ArrayList { new LogHeader("Machine", "box") };
		writer.ErrorLogPath = folder;
		return writer;
	}

	string[] LogLines()
	{
		return File.ReadAllLines(Path.Combine(folder, "XPlicaErrorLog.txt"));
	}

	[Fact]
	public void EntriesFollowTheHeaderAndTheFileIsReleased()
	{
		IErrorLogWriter writer = NewWriter("1.0");
		writer.WriteToLog("Module", "Function", "message");
		writer.WriteToLog("Module", "Function", new InvalidOperationException("broken"));
		writer.WriteToLog("Module", "Function", "12", "5", "description", "detail", null);
		// Closing the writer returns true; the FileStream opened with FileShare.None at the end
		// then shows the file is not left locked.
		Assert.True(ErrorLogger.CloseErrorLogWriter(writer));

		string[] lines = LogLines();
		// The five header lines are the three product lines, the one LogHeader and 80 dashes.
		Assert.Equal(new[] { "Product Name: XPlica", "Product Long Name: XPlica Exporter", "Version: 1.0", "Machine: box", new string('-', 80) },
			lines.Take(5));
		// Five header lines plus three entries make 8 lines.
		Assert.Equal(8, lines.Length);
		Assert.EndsWith("\tmessage", lines[5]);
		Assert.Contains("\tbroken\t", lines[6]);
		// The null passed last shows as a blank field between tabs.
		Assert.Contains("\t12\t5\tdescription\tdetail\t \t", lines[7]);
		// Nothing holds the file between writes.
		new FileStream(Path.Combine(folder, "XPlicaErrorLog.txt"), FileMode.Open, FileAccess.ReadWrite, FileShare.None).Dispose();
	}

	[Fact]
	public void SameHeaderAppendsChangedHeaderStartsANewFile()
	{
		NewWriter("1.0").WriteToLog("Module", "Function", "first");
		NewWriter("1.0").WriteToLog("Module", "Function", "second");
		// An identical header appends: 5 header lines plus 2 entries make 7.
		Assert.Equal(7, LogLines().Length);

		NewWriter("2.0").WriteToLog("Module", "Function", "third");
		string[] lines = LogLines();
		// The changed version starts over: 5 header lines plus 1 entry make 6, and the earlier
		// entries are gone.
		Assert.Equal(6, lines.Length);
		Assert.Equal("Version: 2.0", lines[2]);
		Assert.EndsWith("\tthird", lines[5]);
	}
}

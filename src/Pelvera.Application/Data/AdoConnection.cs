using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Management;
using System.Text;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;

namespace Pelvera.Application.Data
{
	#region AdoConnection
	/// <summary>
	/// Summary description for AdoConnection.
	/// Stands in for the _Connection interface of Microsoft Active Data Objects (ADO) over SQLite:
	/// a .mdb path names a SQLite file, and the Jet text driver (a folder of CSV files) an
	/// in-memory database loaded from the folder at Open, and "Excel 8.0" a .xls workbook, whose
	/// sheets are loaded at Open into an in-memory database and written back at Close after a change.
	/// </summary> 
	public class AdoConnection
    {
        private string _strProvider = "";
        private string _strExtendedProperties= "";
        private string _strDatabaseName = "";

        /// <summary>
        /// The open SQLite connection; null while closed.
        /// </summary>
        internal SqliteConnection connection;

        /// <summary>The workbook an open "Excel 8.0" connection writes to; null otherwise.</summary>
        private string workbookPath;
        private bool workbookChanged;

        /// <summary>
        /// Opens the .mdb file (SQLite) of the given path, relative to the current directory or
        /// absolute.
        /// </summary>
        public AdoConnection(string databaseName) : this("Microsoft.Jet.OLEDB.4.0", "", databaseName)
        {
        }

        /// <summary>
        /// With extended properties "text;HDR=YES;FMT=Delimited" databaseName is a folder whose
        /// CSV files are the tables.
        /// </summary>
        public AdoConnection(string provider, string extendedProperties, string databaseName)
        {
            _strProvider = provider;
            _strExtendedProperties = extendedProperties;
            _strDatabaseName = databaseName;
        }

        /// <summary>
        /// Provider and ExtendedProperties are plain stored strings; setting them does not touch
        /// an open connection, Open reads them.
        /// </summary>
        public string Provider
        {
            get
            {
                return _strProvider;
            }
            set
            {
                _strProvider = value;
            }
        }

        public string ExtendedProperties
        {
            get
            {
                return _strExtendedProperties;
            }
            set
            {
                _strExtendedProperties = value;
            }
        }

        /// <summary>True between a successful Open and Close.</summary>
        public bool IsConnectionStateOpened
        {
            get
            {
                return connection != null;
            }
        }

        /// <summary>
        /// Opens the database with foreign keys on; it may be opened again after Close. A missing
        /// .mdb file fails, as in Jet.
        /// </summary>
        /// <exception cref="AdoConnectionException">The database cannot be opened.</exception>
        public bool Open()
        {
            bool isText = _strExtendedProperties.StartsWith("text;HDR=YES;FMT=Delimited", StringComparison.OrdinalIgnoreCase);
            bool isExcel = _strExtendedProperties.StartsWith("Excel 8.0", StringComparison.OrdinalIgnoreCase);
            Close();
            try
            {
                SqliteConnectionStringBuilder builder = new SqliteConnectionStringBuilder();
                builder.DataSource = isText || isExcel ? ":memory:" : _strDatabaseName;
                builder.FailIfMissing = true;
                connection = new SqliteConnection(builder.ToString());
                connection.Open();
                Execute("PRAGMA foreign_keys=ON");
                if (isText)
                {
                    LoadTextFiles();
                }
                if (isExcel)
                {
                    LoadWorkbook();
                }
                return true;
            }
            catch (Exception ex)
            {
                Close();
                throw new AdoConnectionException(ex.Message);
            }
        }

        /// <summary>An "Excel 8.0" connection that changed a table writes the workbook first.</summary>
        /// <exception cref="AdoConnectionException">The workbook cannot be written.</exception>
        public void Close()
        {
            try
            {
                if (workbookChanged)
                {
                    SaveWorkbook();
                }
            }
            catch (Exception ex)
            {
                throw new AdoConnectionException(ex.Message);
            }
            finally
            {
                workbookPath = null;
                workbookChanged = false;
                if (connection != null)
                {
                    connection.Dispose();
                    connection = null;
                }
            }
        }

        /// <summary>Runs a statement written in the Jet dialect, with any values bound to @p0, @p1...</summary>
        /// <exception cref="AdoConnectionException">The statement fails.</exception>
        public void Execute(string sql, params object[] values)
        {
            try
            {
                using (SqliteCommand command = Command(Translate(sql), values))
                {
                    command.ExecuteNonQuery();
                }
                MarkChanged();
            }
            catch (Exception ex)
            {
                throw new AdoConnectionException(ex.Message);
            }
        }

        /// <summary>Tells whether the table exists; the name is matched without case.</summary>
        public bool IsTableExists(string tableName)
        {
            try
            {
                using (SqliteCommand command = Command("SELECT COUNT(*) FROM sqlite_master WHERE type = 'table' AND name = @p0 COLLATE NOCASE", tableName))
                {
                    return Convert.ToInt32(command.ExecuteScalar()) > 0;
                }
            }
            catch (Exception ex)
            {
                throw new AdoConnectionException(ex.Message);
            }
        }

        /// <summary>A command on the open connection with the values bound to @p0, @p1...</summary>
        internal SqliteCommand Command(string sql, params object[] values)
        {
            if (connection == null)
            {
                throw new AdoConnectionException("Connection is not open");
            }
            SqliteCommand command = connection.CreateCommand();
            command.CommandText = sql;
            for (int i = 0; i < values.Length; i++)
            {
                command.Parameters.Add(new SqliteParameter("@p" + i, values[i] ?? DBNull.Value));
            }
            return command;
        }

        /// <summary>
        /// Rewrites the Jet forms of the given SQL for SQLite: "Delete * From", an ALTER TABLE
        /// adding several columns, #date# literals (as ISO text, the way DateTime is stored;
        /// LIKE #date# matches that date), unbracketed name.csv tables, and TEXT and MEMO columns,
        /// which become text compared without case as in Jet.
        /// </summary>
        internal static string Translate(string sql)
        {
            Match alter = Regex.Match(sql, @"^\s*alter\s+table\s+(\[[^\]]*\]|\S+)\s+add\s+(.*)$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
            if (alter.Success)
            {
                // Commas inside brackets or parentheses do not separate columns.
                string[] columns = Regex.Split(alter.Groups[2].Value, @",(?![^\[(]*[\])])");
                sql = string.Join("; ", Array.ConvertAll(columns, column => "ALTER TABLE " + alter.Groups[1].Value + " ADD " + column.Trim()));
            }
            bool isDdl = Regex.IsMatch(sql, @"^\s*(create|alter)\s", RegexOptions.IgnoreCase);
            sql = Regex.Replace(sql, @"^\s*delete\s+\*\s+from\b", "DELETE FROM", RegexOptions.IgnoreCase);
            // Quoted strings and bracketed names are kept; only the text between them is rewritten.
            return Regex.Replace(sql, @"'(?:[^']|'')*'|\[[^\]]*\]|[^'\[]+", part =>
            {
                string text = part.Value;
                if (text[0] == '\'' || text[0] == '[')
                {
                    return text;
                }
                text = Regex.Replace(text, @"(\blike\s+)?#([^#]*)#", literal =>
                {
                    DateTime date = DateTime.Parse(literal.Groups[2].Value, CultureInfo.InvariantCulture);
                    string iso = date.ToString(date.TimeOfDay.Ticks == 0 ? "yyyy-MM-dd" : "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
                    return literal.Groups[1].Success ? literal.Groups[1].Value + "'" + iso + "%'" : "'" + iso + "'";
                }, RegexOptions.IgnoreCase);
                text = Regex.Replace(text, @"\b\w+\.csv\b", "[$0]", RegexOptions.IgnoreCase);
                return isDdl ? Regex.Replace(text, @"\b(?:TEXT|MEMO)\b(\s*\(\s*\d+\s*\))?", "TEXT$1 COLLATE NOCASE", RegexOptions.IgnoreCase) : text;
            });
        }

        /// <summary>
        /// Loads each CSV file of the folder into a table named by the file name. The first line
        /// holds the headers; a column whose values are all integers (or all numbers) is typed so,
        /// the rest is text; an empty field is NULL.
        /// </summary>
        private void LoadTextFiles()
        {
            string[] types = { "INTEGER", "DOUBLE", "TEXT" };
            foreach (string file in Directory.GetFiles(_strDatabaseName))
            {
                if (!file.EndsWith(".csv", StringComparison.OrdinalIgnoreCase))
                {
                    continue;
                }
                List<string[]> records;
                using (StreamReader reader = new StreamReader(new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.ReadWrite | FileShare.Delete)))
                {
                    records = ReadCsv(reader.ReadToEnd());
                }
                if (records.Count == 0)
                {
                    continue;
                }
                string[] headers = records[0];
                int[] kinds = new int[headers.Length];
                string[] columns = new string[headers.Length];
                string[] parameters = new string[headers.Length];
                for (int i = 0; i < headers.Length; i++)
                {
                    for (int row = 1; row < records.Count; row++)
                    {
                        kinds[i] = Math.Max(kinds[i], Kind(Cell(records[row], i)));
                    }
                    columns[i] = "[" + headers[i] + "] " + types[kinds[i]];
                    parameters[i] = "@p" + i;
                }
                string table = "[" + Path.GetFileName(file) + "]";
                Execute("CREATE TABLE " + table + " (" + string.Join(", ", columns) + ")");
                for (int row = 1; row < records.Count; row++)
                {
                    object[] values = new object[headers.Length];
                    for (int i = 0; i < headers.Length; i++)
                    {
                        string cell = Cell(records[row], i);
                        values[i] = cell.Length == 0 ? DBNull.Value : kinds[i] == 0 ? (object)long.Parse(cell, CultureInfo.InvariantCulture)
                            : kinds[i] == 1 ? (object)double.Parse(cell, CultureInfo.InvariantCulture) : cell;
                    }
                    using (SqliteCommand command = Command("INSERT INTO " + table + " VALUES (" + string.Join(", ", parameters) + ")", values))
                    {
                        command.ExecuteNonQuery();
                    }
                }
            }
        }

        /// <summary>
        /// Loads each sheet of the workbook, when the file exists, into a table of the sheet's
        /// name: the first row holds the column names; a column whose values are all dates, all
        /// numbers or all yes/no is typed so, the rest is text; an empty cell is NULL.
        /// </summary>
        private void LoadWorkbook()
        {
            if (File.Exists(_strDatabaseName))
            {
                IWorkbook workbook;
                using (FileStream stream = new FileStream(_strDatabaseName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                {
                    workbook = new HSSFWorkbook(stream);
                }
                for (int s = 0; s < workbook.NumberOfSheets; s++)
                {
                    ISheet sheet = workbook.GetSheetAt(s);
                    IRow header = sheet.GetRow(0);
                    if (header == null || header.LastCellNum <= 0)
                    {
                        continue;
                    }
                    List<object[]> rows = new List<object[]>();
                    for (int r = 1; r <= sheet.LastRowNum; r++)
                    {
                        object[] values = new object[header.LastCellNum];
                        for (int i = 0; i < values.Length; i++)
                        {
                            values[i] = CellValue(sheet.GetRow(r) == null ? null : sheet.GetRow(r).GetCell(i));
                        }
                        rows.Add(values);
                    }
                    string[] columns = new string[header.LastCellNum];
                    string[] parameters = new string[columns.Length];
                    for (int i = 0; i < columns.Length; i++)
                    {
                        Type type = null;
                        foreach (object[] values in rows)
                        {
                            type = values[i] is DBNull ? type : type == null || type == values[i].GetType() ? values[i].GetType() : typeof(string);
                        }
                        columns[i] = "[" + CellValue(header.GetCell(i)) + "] " + (type == typeof(DateTime) ? "DATETIME" : type == typeof(double) ? "DOUBLE" : type == typeof(bool) ? "YESNO" : "TEXT");
                        parameters[i] = "@p" + i;
                    }
                    using (SqliteCommand command = Command("CREATE TABLE [" + sheet.SheetName + "] (" + string.Join(", ", columns) + ")"))
                    {
                        command.ExecuteNonQuery();
                    }
                    foreach (object[] values in rows)
                    {
                        using (SqliteCommand command = Command("INSERT INTO [" + sheet.SheetName + "] VALUES (" + string.Join(", ", parameters) + ")", values))
                        {
                            command.ExecuteNonQuery();
                        }
                    }
                }
            }
            workbookPath = _strDatabaseName;
        }

        /// <summary>A date, number, yes/no or text; DBNull for an empty cell.</summary>
        private static object CellValue(ICell cell)
        {
            switch (cell == null ? CellType.Blank : cell.CellType == CellType.Formula ? cell.CachedFormulaResultType : cell.CellType)
            {
                case CellType.Numeric:
                    return DateUtil.IsCellDateFormatted(cell) ? (object)cell.DateCellValue ?? DBNull.Value : cell.NumericCellValue;
                case CellType.Boolean:
                    return cell.BooleanCellValue;
                case CellType.String:
                    return cell.StringCellValue;
            }
            return DBNull.Value;
        }

        /// <summary>Notes a change of an "Excel 8.0" connection's tables, for Close to write.</summary>
        internal void MarkChanged()
        {
            workbookChanged = workbookChanged || workbookPath != null;
        }

        /// <summary>
        /// Writes every table as a sheet of its name into the workbook, which it replaces: the
        /// column names in the first row, then the rows, dates as date cells.
        /// </summary>
        private void SaveWorkbook()
        {
            HSSFWorkbook workbook = new HSSFWorkbook();
            ICellStyle dateStyle = workbook.CreateCellStyle();
            dateStyle.DataFormat = HSSFDataFormat.GetBuiltinFormat("m/d/yy h:mm");
            List<string> tables = new List<string>();
            using (SqliteCommand command = Command("SELECT name FROM sqlite_master WHERE type = 'table' ORDER BY rowid"))
            using (SqliteDataReader reader = command.ExecuteReader())
            {
                while (reader.Read())
                {
                    tables.Add(reader.GetString(0));
                }
            }
            foreach (string table in tables)
            {
                ISheet sheet = workbook.CreateSheet(table);
                using (SqliteCommand command = Command("SELECT * FROM [" + table + "]"))
                using (SqliteDataReader reader = command.ExecuteReader())
                {
                    IRow row = sheet.CreateRow(0);
                    for (int i = 0; i < reader.FieldCount; i++)
                    {
                        row.CreateCell(i).SetCellValue(reader.GetName(i));
                    }
                    while (reader.Read())
                    {
                        row = sheet.CreateRow(row.RowNum + 1);
                        for (int i = 0; i < reader.FieldCount; i++)
                        {
                            object value = reader.GetValue(i);
                            if (value is DBNull)
                            {
                                continue;
                            }
                            ICell cell = row.CreateCell(i);
                            if (value is bool)
                            {
                                cell.SetCellValue((bool)value);
                            }
                            else if (value is DateTime)
                            {
                                cell.SetCellValue((DateTime)value);
                                cell.CellStyle = dateStyle;
                            }
                            else if (value is string || value is byte[])
                            {
                                cell.SetCellValue(Convert.ToString(value));
                            }
                            else
                            {
                                cell.SetCellValue(Convert.ToDouble(value, CultureInfo.InvariantCulture));
                            }
                        }
                    }
                }
            }
            using (FileStream stream = new FileStream(workbookPath, FileMode.Create))
            {
                workbook.Write(stream);
            }
        }

        /// <summary>The field at the index, or "" beyond the end of a short record.</summary>
        private static string Cell(string[] record, int index)
        {
            return index < record.Length ? record[index] : "";
        }

        /// <summary>0 for an integer or an empty field, 1 for another number, 2 for text.</summary>
        private static int Kind(string cell)
        {
            long integer;
            double number;
            return cell.Length == 0 || long.TryParse(cell, NumberStyles.Integer, CultureInfo.InvariantCulture, out integer) ? 0
                : double.TryParse(cell, NumberStyles.Float, CultureInfo.InvariantCulture, out number) ? 1 : 2;
        }

        /// <summary>
        /// Splits CSV text into records. Fields are quoted or bare and separated by commas with any
        /// spaces around them; a quoted field may hold commas, doubled quotes and line breaks.
        /// Blank lines are skipped.
        /// </summary>
        private static List<string[]> ReadCsv(string text)
        {
            List<string[]> records = new List<string[]>();
            List<string> fields = new List<string>();
            StringBuilder field = new StringBuilder();
            bool inQuotes = false, wasQuoted = false;
            for (int i = 0; i <= text.Length; i++)
            {
                char c = i < text.Length ? text[i] : '\n';
                if (inQuotes)
                {
                    if (c != '"')
                    {
                        field.Append(c);
                    }
                    else if (i + 1 < text.Length && text[i + 1] == '"')
                    {
                        field.Append(c);
                        i++;
                    }
                    else
                    {
                        inQuotes = false;
                    }
                }
                else if (c == '"')
                {
                    inQuotes = wasQuoted = true;
                    field.Length = 0;
                }
                else if (c == ',' || c == '\r' || c == '\n')
                {
                    string value = wasQuoted ? field.ToString() : field.ToString().Trim();
                    if (c == ',' || fields.Count > 0 || value.Length > 0 || wasQuoted)
                    {
                        fields.Add(value);
                    }
                    if (c != ',' && fields.Count > 0)
                    {
                        records.Add(fields.ToArray());
                        fields.Clear();
                    }
                    field.Length = 0;
                    wasQuoted = false;
                }
                else if (!wasQuoted)
                {
                    field.Append(c);
                }
            }
            return records;
        }
	}
	#endregion

    /// <summary>
    /// Summary description for AdoConnectionException.
    /// </summary>
    public class AdoConnectionException : ApplicationException
    {
        #region Constructors
        public AdoConnectionException(string message) : base(message)
        {
        }
        #endregion
    }
}

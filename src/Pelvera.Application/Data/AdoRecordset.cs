using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Runtime.InteropServices;
using System.Management;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace Pelvera.Application.Data
{
	#region AdoRecordset
	/// <summary>Stands in for the _Recordset interface of ADO.</summary>	
	/// <summary>
	/// Summary description for AdoRecordset.
	/// The result of a query is loaded into memory at Open: a scrollable cursor with an exact
	/// RecordCount and a Filter. The rows of a "SELECT * FROM table" query can be added and
	/// rewritten; each row keeps its rowid for that.
	/// </summary>
	public  class  AdoRecordset 
	{
		AdoConnection connection;
		/// <summary>
		/// The rows of the result, null while closed; the extra last slot of each row holds its
		/// rowid. The view holds the rows that pass the Filter, and position indexes it.
		/// </summary>
		private List<object[]> rows;
		private List<object[]> view;
		private int position;
		private string sql;
		/// <summary>The table whose rows are updatable, null for any other query.</summary>
		private string table;
		private string[] names;
		private Type[] types;
		/// <summary>The Filter as pairs of field index and the value it must equal.</summary>
		private List<KeyValuePair<int, object>> filter = new List<KeyValuePair<int, object>>();
		private bool isEditAdd;
		/// <summary>Fields assigned since the last Update.</summary>
		private HashSet<int> changed = new HashSet<int>();
		private AdoFields fields;

		public AdoRecordset(AdoConnection connection)
		{
			this.connection = connection;
			fields = new AdoFields(this);
		}

		/// <summary>Runs the query, without Filter, and positions on the first row.</summary>
		/// <exception cref="AdoRecordsetException">The query fails.</exception>
		public bool Open(string sql)
		{
			this.sql = sql;
			filter.Clear();
			Requery();
			return true;
		}

		/// <summary>Runs the query again, keeps the Filter and goes back to the first row.</summary>
		public void Requery()
		{
			try
			{
				string query = AdoConnection.Translate(sql);
				Match match = Regex.Match(query, @"^\s*select\s+\*\s+from\s+(\[[^\]]*\]|\w+)\s*(where\b|order\b|$)", RegexOptions.IgnoreCase);
				table = match.Success ? match.Groups[1].Value : null;
				int offset = match.Success ? 1 : 0;
				using (SqliteCommand command = connection.Command(match.Success ? "SELECT rowid, " + query.Substring(query.IndexOf('*')) : query))
				using (SqliteDataReader reader = command.ExecuteReader())
				{
					names = new string[reader.FieldCount - offset];
					types = new Type[names.Length];
					for (int i = 0; i < names.Length; i++)
					{
						names[i] = reader.GetName(i + offset);
						types[i] = reader.GetFieldType(i + offset);
					}
					rows = new List<object[]>();
					while (reader.Read())
					{
						object[] row = new object[names.Length + 1];
						for (int i = 0; i < names.Length; i++)
						{
							row[i] = reader.GetValue(i + offset);
						}
						row[names.Length] = offset == 1 ? reader.GetValue(0) : null;
						rows.Add(row);
					}
				}
			}
			catch (Exception ex)
			{
				Close();
				throw new AdoRecordsetException(ex.Message);
			}
			isEditAdd = false;
			changed.Clear();
			ApplyFilter();
		}

		public void Close()
		{
			rows = view = null;
			table = null;
			isEditAdd = false;
		}

		public bool IsRecordsetStateOpened
		{
			get
			{
				return rows != null;
			}
		}

		/// <summary>True after AddNew until Update.</summary>
		public bool IsRecordsetModeEditAdd
		{
			get
			{
				return isEditAdd;
			}
		}

		public bool EOF
		{
			get
			{
				return View.Count <= position;
			}
		}

		/// <summary>The number of rows that pass the Filter.</summary>
		public int RecordCount
		{
			get
			{
				return View.Count;
			}
		}

		/// <summary>
		/// Conjunctions of [field] = value, the value an integer, a 'string' or true/false; the
		/// rows that match are shown from the first, and "" shows all rows.
		/// </summary>
		public string Filter
		{
			set
			{
				const string term = @"\[([^\]]+)\]\s*=\s*('(?:[^']|'')*'|[^\s']+)";
				if (!Regex.IsMatch(value, "^\\s*(" + term + "(\\s+and\\s+|\\s*$))*$", RegexOptions.IgnoreCase))
				{
					throw new AdoRecordsetException("Filter not supported: " + value);
				}
				filter.Clear();
				foreach (Match match in Regex.Matches(value, term))
				{
					string literal = match.Groups[2].Value;
					bool flag;
					filter.Add(new KeyValuePair<int, object>(FieldIndex(match.Groups[1].Value),
						literal[0] == '\'' ? literal.Substring(1, literal.Length - 2).Replace("''", "'")
						: bool.TryParse(literal, out flag) ? (object)flag : double.Parse(literal, CultureInfo.InvariantCulture)));
				}
				if (rows != null)
				{
					ApplyFilter();
				}
			}
		}

		/// <summary>The fields of the current row, by name (without case) or by index.</summary>
		public AdoFields Fields
		{
			get
			{
				return fields;
			}
		}

		public void MoveNext()
		{
			if (EOF)
			{
				throw new AdoRecordsetException("Either BOF or EOF is True");
			}
			position++;
		}

		public void MoveLast()
		{
			position = Math.Max(View.Count - 1, 0);
		}

		/// <summary>Moves by the given number of rows; moving past the last row gives EOF.</summary>
		public void Move(int count)
		{
			position = Math.Min(position + count, View.Count);
		}

		/// <summary>Adds an empty row and makes it current; Update inserts it.</summary>
		public void AddNew()
		{
			if (table == null)
			{
				throw new AdoRecordsetException("The recordset cannot be updated");
			}
			object[] row = new object[names.Length + 1];
			for (int i = 0; i < names.Length; i++)
			{
				row[i] = DBNull.Value;
			}
			rows.Add(row);
			view.Add(row);
			position = view.Count - 1;
			isEditAdd = true;
			changed.Clear();
		}

		/// <summary>
		/// Inserts the row begun by AddNew, which stays current, or rewrites the assigned fields
		/// of the current row.
		/// </summary>
		public void Update()
		{
			if (changed.Count == 0 && !isEditAdd)
			{
				return;
			}
			object[] row = Current();
			if (table == null)
			{
				throw new AdoRecordsetException("The recordset cannot be updated");
			}
			List<string> columns = new List<string>();
			List<string> parameters = new List<string>();
			List<object> values = new List<object>();
			foreach (int i in changed)
			{
				columns.Add("[" + names[i] + "]");
				parameters.Add("@p" + values.Count);
				values.Add(row[i]);
			}
			try
			{
				if (isEditAdd)
				{
					using (SqliteCommand command = connection.Command(columns.Count == 0 ? "INSERT INTO " + table + " DEFAULT VALUES"
						: "INSERT INTO " + table + " (" + string.Join(", ", columns) + ") VALUES (" + string.Join(", ", parameters) + ")", values.ToArray()))
					{
						command.ExecuteNonQuery();
					}
					using (SqliteCommand command = connection.Command("SELECT last_insert_rowid()"))
					{
						row[names.Length] = command.ExecuteScalar();
					}
				}
				else
				{
					values.Add(row[names.Length]);
					using (SqliteCommand command = connection.Command("UPDATE " + table + " SET " + string.Join(", ", columns.Zip(parameters, (column, parameter) => column + " = " + parameter)) + " WHERE rowid = @p" + columns.Count, values.ToArray()))
					{
						command.ExecuteNonQuery();
					}
				}
				connection.MarkChanged();
			}
			catch (Exception ex)
			{
				throw new AdoRecordsetException(ex.Message);
			}
			isEditAdd = false;
			changed.Clear();
		}

		/// <summary>
		/// Gets the late binding Objuect from the Recordset collection
		/// </summary>
		public object GetLateBindingObject()
		{
			if (rows != null )
			{
				// The recordset itself: a late bound Move(n) moves this same cursor.
				return this;
			}
			else
			{
				// Raised when the recordset is not open.
				throw new AdoRecordsetException("Recordset object is not initialized");
			}
		}

		internal object GetField(int index)
		{
			return Current()[CheckIndex(index)];
		}

		/// <summary>
		/// Text assigned to a date, yes/no or number field is converted to the field's type, as
		/// Jet does; null is stored as NULL.
		/// </summary>
		internal void SetField(int index, object value)
		{
			object[] row = Current();
			CheckIndex(index);
			try
			{
				string text = value as string;
				if (text != null && types[index] != typeof(string) && types[index] != typeof(object))
				{
					value = text.Length == 0 ? DBNull.Value : Convert.ChangeType(text, types[index]);
				}
			}
			catch (Exception ex)
			{
				throw new AdoFieldException(ex.Message);
			}
			row[index] = value ?? DBNull.Value;
			changed.Add(index);
		}

		/// <summary>The index of the field with the given name, matched without case.</summary>
		internal int FieldIndex(string name)
		{
			int index = Array.FindIndex(names ?? new string[0], field => string.Equals(field, name, StringComparison.OrdinalIgnoreCase));
			if (index < 0)
			{
				throw new AdoFieldException("Item cannot be found in the collection: " + name);
			}
			return index;
		}

		private int CheckIndex(int index)
		{
			if (index < 0 || index >= names.Length)
			{
				throw new AdoFieldException("Item cannot be found in the collection: " + index);
			}
			return index;
		}

		private object[] Current()
		{
			if (EOF || position < 0)
			{
				throw new AdoFieldException("Either BOF or EOF is True, or the current record has been deleted");
			}
			return view[position];
		}

		/// <summary>The rows that pass the Filter; throws while the recordset is closed.</summary>
		private List<object[]> View
		{
			get
			{
				if (view == null)
				{
					throw new AdoRecordsetException("Operation is not allowed when the object is closed");
				}
				return view;
			}
		}

		private void ApplyFilter()
		{
			view = rows.FindAll(row => filter.TrueForAll(term => IsEqual(row[term.Key], term.Value)));
			position = 0;
		}

		/// <summary>Compares text without case, numbers and yes/no by value; NULL equals nothing.</summary>
		private static bool IsEqual(object value, object literal)
		{
			try
			{
				return !(value is DBNull) && (literal is string ? string.Equals(Convert.ToString(value), (string)literal, StringComparison.OrdinalIgnoreCase)
					: literal is bool ? Convert.ToBoolean(value) == (bool)literal : Convert.ToDouble(value) == (double)literal);
			}
			catch (Exception)
			{
				return false;
			}
		}
	}	
	#endregion

	/// <summary>
	/// The Fields collection of an AdoRecordset: VB callers write rs.Fields("name") = value.
	/// </summary>
	public class AdoFields
	{
		AdoRecordset recordset;

		internal AdoFields(AdoRecordset recordset)
		{
			this.recordset = recordset;
		}

		/// <exception cref="AdoFieldException">No such field, or no current row.</exception>
		public object this[string name]
		{
			get
			{
				return recordset.GetField(recordset.FieldIndex(name));
			}
			set
			{
				recordset.SetField(recordset.FieldIndex(name), value);
			}
		}

		public object this[int index]
		{
			get
			{
				return recordset.GetField(index);
			}
			set
			{
				recordset.SetField(index, value);
			}
		}
	}
    /// <summary>
    /// Summary description for AdoRecordsetException.
    /// </summary>
    public class AdoRecordsetException : ApplicationException
    {
        #region Constructors
        public AdoRecordsetException(string message) : base(message)
        {
        }
        #endregion
    }

    /// <summary>
    /// Summary description for AdoFieldException.
    /// </summary>
    public class AdoFieldException : ApplicationException
    {
        #region Constructors
        public AdoFieldException(string message) : base(message)
        {
        }
        #endregion
    }
}

/*
 * Holds the state that metadata file writers share: an ordered list of default header names, a
 * value for each in the current row, a list of unique header names, and a flag telling whether
 * metadata can be written. Subclasses write the file format through the abstract members and clear
 * the flag with SetCanWriteMetadata when the target cannot be written. The unique-name helpers
 * clean a header, then append _1, _2 and so on until it differs, ignoring case, from every name
 * already recorded.
 */
using System;
using System.Collections;

using Microsoft.SharePoint;

using Pelvera.Application;
using Pelvera.Application.Logging;

namespace Pelvera.XPlica.FileSystem.Exporting
{
	internal abstract class MetadataFileWriter : IMetadataFileWriter
	{
		/// <summary>
		/// Created by the first AddNewDefaultHeader; the order of the headers is the column order.
		/// </summary>
		protected ArrayList defaultHeaders;
		/// <summary>
		/// Keyed by header name; only headers already in defaultHeaders can be given a value.
		/// </summary>
		protected Hashtable defaultProperties;
		protected ArrayList uniqueHeaders;

		protected IErrorLogWriter errorLogWriter;
		protected IMetadataTracker tracker;

		private bool _canWriteMetadata;

		#region "Abstract Methods and Properties"
		public abstract MetadataFileType FileType
		{
			get;
		}

		public abstract string FileName
		{
			get;
		}

		public abstract void Open(string filePath, string fileName, System.IO.FileMode fileMode, bool overwriteExisting);
		public abstract void Close();

		/// <summary>
		/// This method is always called before the metadata
		/// </summary>
		/// <param name="headers">Enumerator to a list of custom string array</param>
		public abstract void WriteHeaders(IEnumerator headers);

		/// <summary>
		/// This method is always called after all headers are written
		/// </summary>
		public abstract void AddNewMetadata();

		public abstract void WriteMetadataValue(object value, SPFieldType columnType);

		/// <summary>
		/// This method should be called after each item's metadata are written
		/// </summary>
		public abstract void UpdateMetadata();
		#endregion

		public MetadataFileWriter(IErrorLogWriter errorLogWriter, IMetadataTracker tracker)
		{
			_canWriteMetadata = true;
			defaultHeaders = null;
			defaultProperties = null;
			uniqueHeaders = null;

			this.errorLogWriter = errorLogWriter;
			this.tracker = tracker;
		}

		public MetadataFileWriter(IErrorLogWriter errorLogWriter)
		{
			_canWriteMetadata = true;
			defaultHeaders = null;
			defaultProperties = null;
			uniqueHeaders = null;

			this.errorLogWriter = errorLogWriter;
			this.tracker = null;
		}

		public virtual bool CanWriteMetadata
		{
			get { return _canWriteMetadata; }
		}

		public virtual void AddNewDefaultHeader(string header)
		{
			if (null == defaultHeaders)
				defaultHeaders = new ArrayList();

			// Duplicates are ignored; ArrayList.Contains compares with Equals, so the check is
			// case-sensitive.
			if (null != defaultHeaders && !defaultHeaders.Contains(header))
				defaultHeaders.Add(header);
		}

		public virtual void RemoveDefaultHeader(string header)
		{
			if (null != defaultHeaders && defaultHeaders.Contains(header))
				defaultHeaders.Remove(header);

			// The header's value is removed too, so a header added again starts without one.
			if (null != defaultProperties && defaultProperties.ContainsKey(header))
				defaultProperties.Remove(header);
		}

		public virtual void SetDefaultHeaderValue(string header, string value)
		{
			if (null != defaultHeaders && defaultHeaders.Contains(header))
			{
				if (null == defaultProperties)
					defaultProperties = new Hashtable();

				if (null != defaultProperties)
					defaultProperties[header] = value;
			}
		}

		/// <summary>
		/// GetUniqueDisplayName creates uniqueHeaders when it is missing, so the null check below
		/// always passes.
		/// </summary>
		protected string AddNewUniqueHeader(int position, string header)
		{
			string uniqueHeader;

			uniqueHeader = GetUniqueDisplayName(header);
			if (null != uniqueHeaders)
				uniqueHeaders.Insert(position, uniqueHeader);

			return uniqueHeader;
		}

		protected string AddNewUniqueHeader(string header)
		{
			string uniqueHeader;

			uniqueHeader = GetUniqueDisplayName(header);
			if (null != uniqueHeaders)
				uniqueHeaders.Add(uniqueHeader);

			return uniqueHeader;
		}

		protected bool ContainsHeader(string uniqueDisplayName)
		{
			int i;
			bool result;

			result = false;
			// uniqueHeaders must exist here; GetUniqueDisplayName creates it before calling, and
			// other callers must make sure it exists.
			for (i = 0; i < uniqueHeaders.Count; i++)
			{
				// The comparison ignores case under the current culture, so Title and TITLE count
				// as the same header.
				result = string.Compare((string)uniqueHeaders[i], uniqueDisplayName, true, System.Threading.Thread.CurrentThread.CurrentCulture) == 0;
				if (result)
					break;
			}

			return result;
		}

		private string GetUniqueDisplayName(string displayName)
		{
			string result, temp;
			int counter;

			temp = Common.GetValidFieldName(displayName);
			result = temp;
			counter = 1;

			if (null == uniqueHeaders)
				uniqueHeaders = new ArrayList();

			if (null != uniqueHeaders && ContainsHeader(temp))
			{
				do
				{
					// The suffix goes on the cleaned name: if Title and Title_1 are recorded, a
					// header that cleans to Title gives Title_2. The name is recorded by
					// AddNewUniqueHeader, not here.
					result = string.Format("{0}_{1}", temp, Convert.ToString(counter));
					counter++;
				}
				while(ContainsHeader(result));
			}

			return result;
		}

		protected void SetCanWriteMetadata(bool value)
		{
			_canWriteMetadata = value;
		}

	}
}

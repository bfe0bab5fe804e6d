using Pelvera.Application.Logging;

namespace Pelvera.XPlica.FileSystem.Exporting
{
	internal sealed partial class CsvFileWriter
	{
		/// <summary>
		/// Open and every write report to the tracker, so it must not be null.
		/// </summary>
		public CsvFileWriter(IErrorLogWriter errorLogWriter, IMetadataTracker tracker) : base(errorLogWriter, tracker)
		{
			metaStreamWriter = null;
			m_metadataCsvName = null;
		}
	}
}

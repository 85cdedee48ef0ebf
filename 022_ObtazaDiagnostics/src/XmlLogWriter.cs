using System;
using System.Diagnostics;
using System.IO;
using System.Xml.Linq;

namespace Obtaza.Diagnostics
{
	/// <summary>
	/// Appends log entries to an XML file: a Log root with one Entry element per call, stamped
	/// with the time and the entry type.
	/// </summary>
	public class XmlLogWriter
	{
		private string _fileName;

		public XmlLogWriter(string fileName)
		{
			_fileName = fileName;
		}

		public void WriteEntry(string message, EventLogEntryType type)
		{
			XDocument document = File.Exists(_fileName) ? XDocument.Load(_fileName) : new XDocument(new XElement("Log"));
			document.Root.Add(new XElement("Entry",
				new XAttribute("Date", DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss")),
				new XAttribute("Type", type.ToString()),
				message));
			document.Save(_fileName);
		}
	}
}

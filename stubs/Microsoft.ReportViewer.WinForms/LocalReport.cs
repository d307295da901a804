// Stand-in for ReportViewer's LocalReport (a report renderer that no registry here serves): it
// doesn't lay out the report, it writes the values of its data sources as text into the one
// stream that the callback gives for the format's file extension.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace Microsoft.Reporting.WinForms
{
    public delegate Stream CreateStreamCallback(string name, string extension, Encoding encoding, string mimeType, bool willSeek);

    public class Warning
    {
    }

    public class ReportDataSource
    {
        public ReportDataSource(string name, object value)
        {
            Name = name;
            Value = value;
        }

        internal string Name { get; private set; }
        internal object Value { get; private set; }
    }

    public class LocalReport
    {
        public LocalReport()
        {
            DataSources = new List<ReportDataSource>();
        }

        public string ReportPath { get; set; }
        public IList<ReportDataSource> DataSources { get; private set; }

        public void Render(string format, string deviceInfo, CreateStreamCallback createStream, out Warning[] warnings)
        {
            var extension = format.ToLowerInvariant() == "word" ? "doc" : format.ToLowerInvariant();
            var stream = createStream(Path.GetFileNameWithoutExtension(ReportPath), extension, Encoding.UTF8, "text/plain", false);
            var writer = new StreamWriter(stream, Encoding.UTF8);
            foreach (var dataSource in DataSources)
                foreach (var row in dataSource.Value as IEnumerable ?? new[] { dataSource.Value })
                    foreach (var property in row.GetType().GetProperties())
                        writer.WriteLine("{0}: {1}", property.Name, property.GetValue(row, null));
            writer.Flush();
            warnings = new Warning[0];
        }
    }
}

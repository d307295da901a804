/*
 * Turns each entry of ResultTable into a certificate file by rendering the Certificate.rdlc report
 * once per entry and per ticked format, PDF or Word. The generate click runs GenerateReport for
 * each chosen format. The report renderer then calls CreateStream, which opens a file in the
 * folder held by filepath, using the name that GenerateReport writes into filename just before
 * rendering. filepath comes from the saved setting when the control loads, and it is replaced and
 * saved again when the user picks another folder.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.IO;
using CompetitionStopwatch.Properties;
using PGK.Extensions;
using Microsoft.Reporting.WinForms;
using System.Threading.Tasks;

namespace CompetitionStopwatch.Controls
{
    /// <summary>
    /// Interaction logic for Certificate.xaml
    /// </summary>
    public partial class Certificate : UserControl
    {
        /// <summary>
        /// Collects every stream CreateStream opens during one Render call. It is reset for each
        /// certificate and closed once Render returns or throws.
        /// </summary>
        private IList<Stream> m_streams;
        /// <summary>
        /// Name without extension of the file being rendered. GenerateReport sets it for each entry
        /// before Render, so CreateStream can build the path from it.
        /// </summary>
        private String filename;
        /// <summary>
        /// Target folder. Generation reads this field, not the text box.
        /// </summary>
        private String filepath;

        /// <summary>
        /// Must be set before generating. Each entry yields one file per ticked format.
        /// </summary>
        public List<CertificateData> ResultTable
        {
            get;
            set;
        }

        public Certificate()
        {
            InitializeComponent();
        }

        // Routine to provide to the report renderer, in order to
        //    save an image for each page of the report.
        private Stream CreateStream(string name, string fileNameExtension, Encoding encoding,
            string mimeType, bool willSeek)
        {
            // Example: folder D:\Out, team Blau and extension pdf give D:\Out\Urkunde Blau.pdf.
            // FileMode.Create overwrites an existing file with that name.
            Stream stream = new FileStream(filepath + "\\" + filename + "." + fileNameExtension, FileMode.Create);
            m_streams.Add(stream);
            return stream;
        }

        private void ButtonGenerate_Click(object sender, RoutedEventArgs e)
        {
            try
            {
                if (CheckBoxPdf.IsChecked.Value)
                {
                    // Wait blocks until every certificate of this format is written, so PDF
                    // finishes before Word starts. An exception inside the task comes back wrapped
                    // in an AggregateException and lands in the catch below.
                    Task.Factory.StartNew(() => GenerateReport("pdf")).Wait();
                }
                if (CheckBoxWord.IsChecked.Value)
                {
                    Task.Factory.StartNew(() => GenerateReport("word")).Wait();
                }
                // Shown even when neither box is ticked.
                MessageBox.Show("Die Urkunden wurden unter " + filepath + " gespeichert.", "Fertig!");
            }
            catch (Exception ex)
            {
                MessageBox.Show("Leider trat ein Fehler bei der Generierung der Urkunden auf!");
                ex.Log();
            }
            // Raised after success and after failure alike, so the host closes the window in both
            // cases.
            if (ModalWindowShouldBeClosed != null)
            {
                ModalWindowShouldBeClosed(this, new EventArgs());
            }
        }

        public event EventHandler ModalWindowShouldBeClosed;
        private void GenerateReport(string outputType)
        {
            foreach (var certData in ResultTable)
            {
                LocalReport report = new LocalReport();
                report.ReportPath = "Certificate.rdlc";
                // Each report gets a one-item list, so it prints only this entry.
                var reportDataSource = new ReportDataSource("DataSetCertData", new List<CertificateData> { certData });
                report.DataSources.Add(reportDataSource);
                filename = "Urkunde " + certData.TeamName; // Set filename

                string deviceInfo = string.Empty;

                if (outputType == "pdf")
                {
                    // Fixes the PDF page size at 8.7 by 12.0 inches.
                    deviceInfo =
                        "<DeviceInfo>" +
                        "  <PageWidth>8.7in</PageWidth>" +
                        "  <PageHeight>12.0in</PageHeight>" +
                        "</DeviceInfo>";
                }
                if (outputType == "word")
                {
                    deviceInfo =
                        "<DeviceInfo>" +
                        "</DeviceInfo>";
                }
                Warning[] warnings;
                m_streams = new List<Stream>();
                try
                {
                    // The renderer asks CreateStream for each stream it writes.
                    report.Render(outputType, deviceInfo, CreateStream, out warnings);
                }
                finally
                {
                    foreach (Stream stream in m_streams)
                    {
                        stream.Position = 0;
                        stream.Close();
                        stream.Dispose();
                    }
                }
            }
        }

        private void ButtonSelectFilePath_Click(object sender, RoutedEventArgs e)
        {
            System.Windows.Forms.FolderBrowserDialog folderBrowserDialog = new System.Windows.Forms.FolderBrowserDialog();
            // The dialog opens at the folder currently shown. On cancel, the field, the text box
            // and the setting all stay unchanged.
            folderBrowserDialog.SelectedPath = TextBoxFilePath.Text;
            if (folderBrowserDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                filepath = folderBrowserDialog.SelectedPath;
                TextBoxFilePath.Text = filepath;
                // Saved so the next load starts in this folder.
                Settings.Default.LastSelectedCertDir = filepath;
                Settings.Default.Save();
            }
        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            // An empty saved folder, which is the default, falls back to the user's Personal
            // folder.
            if (Settings.Default.LastSelectedCertDir.IsEmpty())
            {
                TextBoxFilePath.Text = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            }
            else
            {
                TextBoxFilePath.Text = Settings.Default.LastSelectedCertDir;                
            }
            filepath = TextBoxFilePath.Text;
        }
    }
}

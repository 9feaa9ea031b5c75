// Stand-in for the document editors (outside programs such as a word processor) that the console
// loads from doc\*.dll through IDocumentApplication: a plain text editor window. It writes the
// document into a temporary file, shows its text for editing, saves the text back into that file
// when the window closes and then reports the file with DocumentClosed, as an editor does.
using System;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using renralin.console.shared;

namespace DocumentEditor.StandIn
{
    public class TextEditor : IDocumentApplication
    {
        public event IDocumentApplication.DocumentClosedEventHandler DocumentClosed;
        public event IDocumentApplication.DocumentErrorEventHandler DocumentError;

        public string gsInterfaceName { get { return "Texteditor"; } }

        public void gEditDocument(long lDokID)
        {
            try
            {
                var doc = new clsDocument(lDokID);
                string file = Path.Combine(Path.GetTempPath(), "edit_" + lDokID + "_" + doc.sDateiName);
                File.Delete(file); // a copy left by an earlier edit: the document is written afresh
                if (!doc.bSaveDocument(file)) throw new IOException("Das Dokument " + lDokID + " konnte nicht gelesen werden.");
                var editor = new frmTextEditor(doc.sTitel, File.ReadAllText(file, Encoding.UTF8));
                editor.FormClosed += (s, e) =>
                {
                    File.WriteAllText(file, editor.txtText.Text, new UTF8Encoding(false));
                    DocumentClosed?.Invoke(lDokID, file);
                };
                editor.Show();
            }
            catch (Exception ex)
            {
                DocumentError?.Invoke(lDokID, ex);
            }
        }
    }

    public class frmTextEditor : Form
    {
        public readonly TextBox txtText = new TextBox { Name = "txtText", Multiline = true, ScrollBars = ScrollBars.Both, Dock = DockStyle.Fill, AcceptsReturn = true, AcceptsTab = true };

        public frmTextEditor(string title, string text)
        {
            Name = "frmTextEditor";
            Text = title + " - Texteditor";
            ClientSize = new Size(600, 400);
            txtText.Text = text;
            Controls.Add(txtText);
        }
    }
}

/*
 * A modal dialog listing the given companies in a list that fills the form, with OK and Cancel on
 * a bottom panel; after it returns OK, the caller reads the choice through SelectedMandant and
 * SelectedText.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using renralin.core.Extensions;
using renralin.core.Models;

namespace renralin.core.Views
{
    /// <summary>
    /// Lets the user pick one of the Sage 100 companies (number and name); the first is preselected,
    /// a double click confirms.
    /// </summary>
    public class MandanteSelector : XtraForm
    {
        private readonly ListBoxControl _list = new ListBoxControl { Dock = DockStyle.Fill };

        public MandanteSelector(Dictionary<short, string> mandanten)
        {
            Text = "Mandant auswählen";
            StartPosition = FormStartPosition.CenterParent;
            var ok = new SimpleButton { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Right };
            var cancel = new SimpleButton { Text = "Abbrechen", DialogResult = DialogResult.Cancel, Dock = DockStyle.Right };
            var buttons = new Panel { Dock = DockStyle.Bottom, Height = 30 };
            buttons.Controls.AddRange(new Control[] { ok, cancel });
            Controls.Add(_list);
            Controls.Add(buttons);
            AcceptButton = ok;
            CancelButton = cancel;
            _list.AddItems(mandanten);
            // With an empty dictionary nothing is preselected, and SelectedText is then null.
            if (_list.Items.Count > 0) _list.SelectedIndex = 0;
            // Setting DialogResult on a modal form closes it, so a double click confirms like OK
            // with whatever item is selected.
            _list.DoubleClick += (s, e) => { DialogResult = DialogResult.OK; };
        }

        public short SelectedMandant => _list.GetSelectedItem<short>();

        public string SelectedText => (_list.SelectedItem as KeyTextPair<short>)?.Text;
    }
}

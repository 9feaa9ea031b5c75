using System.Windows.Forms;
using renralin.core.Models;

namespace renralin.core.Views
{
    /// <summary>
    /// The template view of a list with its edit part: the master above, the slave below, both hosted
    /// as in abxListElement; title, menu and button bar follow the master.
    /// </summary>
    public class abxListEditElement : abxListElement
    {
        public abxListEditElement(abxControlWrapper master, abxControlWrapper slave) : base(Split(master, slave), master, slave) { }

        private static Control Split(abxControlWrapper master, abxControlWrapper slave)
        {
            var split = new SplitContainer { Dock = DockStyle.Fill, Orientation = Orientation.Horizontal };
            split.Panel1.Controls.Add(Fill(master.Control));
            split.Panel2.Controls.Add(Fill(slave.Control));
            return split;
        }
    }
}

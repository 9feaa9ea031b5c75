// Stand-in for DevExpress (DevExpress.XtraGrid): the grid on the WinForms DataGridView, its view
// whose layout (columns' order, width, visibility) is written to and read from a stream, and the
// user control that edits one row through field bindings.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;
using DevExpress.Utils.Serializing;
using DevExpress.XtraEditors;
using DevExpress.XtraGrid.Views.Base;

namespace DevExpress.XtraGrid
{
    public class GridControl : DataGridView
    {
        public GridControl()
        {
            MainView = new BaseView(this) { Name = "gridView1" };
            ViewCollection.Add(MainView);
        }

        public BaseView MainView { get; }
        public Collection<BaseView> ViewCollection { get; } = new Collection<BaseView>();
    }
}

namespace DevExpress.XtraGrid.Views.Base
{
    public class BaseView : Component, ISupportXtraSerializer
    {
        public BaseView(GridControl gridControl) { GridControl = gridControl; }

        public string Name { get; set; }
        public GridControl GridControl { get; }

        public void SaveLayoutToStream(Stream stream)
        {
            var layout = new XElement("Layout",
                GridControl.Columns.Cast<DataGridViewColumn>().Select(c => new XElement("Column",
                    new XAttribute("Name", c.Name), new XAttribute("DisplayIndex", c.DisplayIndex),
                    new XAttribute("Width", c.Width), new XAttribute("Visible", c.Visible))));
            layout.Save(stream);
        }

        public void RestoreLayoutFromStream(Stream stream)
        {
            var layout = XElement.Load(stream);
            var order = new List<DataGridViewColumn>();
            foreach (var saved in layout.Elements("Column").OrderBy(e => (int)e.Attribute("DisplayIndex")))
            {
                var column = GridControl.Columns[(string)saved.Attribute("Name")];
                if (column == null) continue;
                column.Width = (int)saved.Attribute("Width");
                column.Visible = (bool)saved.Attribute("Visible");
                order.Add(column);
            }
            // The saved columns, then those the layout doesn't know, each moved to the end in turn.
            order.AddRange(GridControl.Columns.Cast<DataGridViewColumn>().Except(order).OrderBy(c => c.DisplayIndex).ToList());
            foreach (var column in order) MoveToEnd(column);
        }

        /// <summary>
        /// Mono's grid sorts columns of equal DisplayIndex by their index, so a column given the last
        /// one may stay in front of the last column; an index past the end puts it last there, while
        /// WinForms on .NET takes only the last index.
        /// </summary>
        private void MoveToEnd(DataGridViewColumn column)
        {
            try { column.DisplayIndex = GridControl.Columns.Count; }
            catch (ArgumentOutOfRangeException) { column.DisplayIndex = GridControl.Columns.Count - 1; }
        }
    }
}

namespace DevExpress.XtraGrid.Views.Grid
{
    /// <summary>
    /// A user control that edits one row: each control named by SetBoundFieldName is bound to
    /// that field of the row handed in as DataSource, and writes its value back as it changes.
    /// </summary>
    public class EditFormUserControl : XtraUserControl
    {
        private readonly Dictionary<Control, string> fields = new Dictionary<Control, string>();
        private readonly List<Binding> bindings = new List<Binding>();
        private object dataSource;

        public void SetBoundFieldName(Control control, string fieldName)
        {
            fields[control] = fieldName;
            Bind();
        }

        /// <summary>The row being edited, handed in by whoever shows the editor.</summary>
        public object DataSource
        {
            get => dataSource;
            set { dataSource = value; Bind(); }
        }

        private void Bind()
        {
            // Mono's binding keeps writing into its old row after Remove: it is stopped first.
            foreach (var b in bindings) { b.DataSourceUpdateMode = DataSourceUpdateMode.Never; b.Control.DataBindings.Remove(b); }
            bindings.Clear();
            if (dataSource == null) return;
            foreach (var field in fields)
            {
                var property = TypeDescriptor.GetProperties(field.Key)["EditValue"] != null ? "EditValue" : "Text";
                // An emptied editor writes null into its field, not Mono's default DBNull (no string field takes it).
                var binding = new Binding(property, dataSource, field.Value, true, DataSourceUpdateMode.OnPropertyChanged) { DataSourceNullValue = null };
                field.Key.DataBindings.Add(binding);
                bindings.Add(binding);
            }
        }
    }
}

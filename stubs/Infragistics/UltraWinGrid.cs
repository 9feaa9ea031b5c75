// Stand-in for Infragistics.Win.UltraWinGrid (Infragistics WinForms suite): UltraGrid is a
// DataGridView; bands, columns, rows and cells are views on its columns, rows and cells.
// Layout and look-and-feel settings are kept; those a DataGridView has (hidden, width, caption,
// position, read-only, selection, colours) are applied to it.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinDataSource;

namespace Infragistics.Win.UltraWinGrid
{
    /// <summary>
    /// Lets code written against bands, columns, rows and cells drive a DataGridView. Grid columns
    /// are matched to the first band's columns by data property name, or by name when there is
    /// none. Rows and cells are wrapped on first use and cached per DataGridView row until the next
    /// DataSource assignment, and a column pushes its settings to its DataGridView column whenever
    /// one of them changes. After a reset binding the grid applies the layout, raises
    /// InitializeLayout once per data source and InitializeRow for each row, then watches the bound
    /// IBindingList: added rows are initialized after a BeginInvoke or EndUpdate, and changed rows
    /// at once outside BeginUpdate. An exporter writes the visible columns and rows to an XML
    /// workbook.
    /// </summary>
    public enum Activation { AllowEdit, ActivateOnly, NoEdit, Disabled }
    public enum AllowAddNew { Default, No, Yes, TemplateOnTop, TemplateOnBottom, FixedAddRowOnTop, FixedAddRowOnBottom, TemplateOnTopWithTabRepeat }
    public enum AllowColMoving { Default, NotAllowed, WithinBand, WithinGroup }
    public enum AllowColSizing { Default, None, Free, Synchronized }
    public enum AllowColSwapping { Default, NotAllowed, WithinBand, WithinGroup }
    public enum AllowRowSummaries { Default, False, True, BasedOnDataType, SingleSummary, SingleSummaryBasedOnDataType }
    public enum AutoFitStyle { None, ResizeAllColumns, ExtendLastColumn }
    public enum CellClickAction { Default, Edit, RowSelect, CellSelect, EditAndSelectText }
    public enum ColumnAutoSizeMode { Default, None, VisibleRows, SiblingRowsOnly, AllRowsInBand }
    public enum ColumnStyle { Default, Edit, EditButton, CheckBox, DropDown, DropDownList, DropDownValidate, Button, DropDownCalendar, Date, DateTime, Time, Integer, Double, Currency, ReadOnly, TriStateCheckBox, FormattedText, URL, Image, Color, Font }
    public enum FilterUIType { Default, HeaderIcons, FilterRow }
    public enum FixedRowStyle { Default, Top, Bottom }
    public enum HeaderClickAction { Default, Select, SortSingle, SortMulti, ExternalSortSingle, ExternalSortMulti }
    public enum LabelPosition { Default, None, Left, Top, Right, Bottom, LabelOnly }
    public enum RowConnectorStyle { Default, None, Dotted, Dashed, Solid, Inset, Raised }
    public enum RowLayoutStyle { None, ColumnLayout, GroupLayout }
    public enum RowSizing { Default, Fixed, Free, AutoFixed, AutoFree, Synchronized }
    public enum ScrollBounds { ScrollToLastItem, ScrollToFill }
    public enum ScrollStyle { Deferred, Immediate }
    public enum SelectType { Default, None, Single, Extended, SingleAutoDrag, ExtendedAutoDrag }
    public enum SortIndicator { None, Ascending, Descending, Disabled }
    public enum SummaryDisplayAreas { Default = 0, None = 1, Top = 2, TopFixed = 4, Bottom = 8, BottomFixed = 16, InGroupByRows = 32, GroupByRowsFooter = 64, HideDataRowFooters = 128 }
    public enum SummaryPosition { Left, Right, Center, UseSummaryPositionColumn }
    public enum SummaryType { Average, Count, Formula, Maximum, Minimum, Sum, Custom }
    public enum TabNavigation { NextCell, NextControl, NextControlOnLastCell }
    public enum ViewStyle { SingleBand, MultiBand }

    public class InitializeLayoutEventArgs : EventArgs
    {
        public InitializeLayoutEventArgs(UltraGridLayout layout) { Layout = layout; }
        public UltraGridLayout Layout { get; }
    }

    public class InitializeRowEventArgs : EventArgs
    {
        public InitializeRowEventArgs(UltraGridRow row, bool reInitialize) { Row = row; ReInitialize = reInitialize; }
        public UltraGridRow Row { get; }
        public bool ReInitialize { get; }
    }

    public class CellEventArgs : EventArgs
    {
        public CellEventArgs(UltraGridCell cell) { Cell = cell; }
        public UltraGridCell Cell { get; }
    }

    public class BeforeCellUpdateEventArgs : CancelEventArgs
    {
        public BeforeCellUpdateEventArgs(UltraGridCell cell, object newValue) { Cell = cell; NewValue = newValue; }
        public UltraGridCell Cell { get; }
        public object NewValue { get; }
    }

    public enum RowArea { Unknown, Cells, RowSelectorArea }

    public class DoubleClickRowEventArgs : EventArgs
    {
        public DoubleClickRowEventArgs(UltraGridRow row, RowArea rowArea) { Row = row; RowArea = rowArea; }
        public UltraGridRow Row { get; }
        public RowArea RowArea { get; }
    }

    public class DoubleClickCellEventArgs : EventArgs
    {
        public DoubleClickCellEventArgs(UltraGridCell cell) { Cell = cell; }
        public UltraGridCell Cell { get; }
    }

    public class AfterSelectChangeEventArgs : EventArgs
    {
        public AfterSelectChangeEventArgs(Type type) { Type = type; }
        public Type Type { get; }
    }

    public delegate void InitializeLayoutEventHandler(object sender, InitializeLayoutEventArgs e);
    public delegate void InitializeRowEventHandler(object sender, InitializeRowEventArgs e);
    public delegate void CellEventHandler(object sender, CellEventArgs e);
    public delegate void BeforeCellUpdateEventHandler(object sender, BeforeCellUpdateEventArgs e);
    public delegate void DoubleClickRowEventHandler(object sender, DoubleClickRowEventArgs e);
    public delegate void DoubleClickCellEventHandler(object sender, DoubleClickCellEventArgs e);
    public delegate void AfterSelectChangeEventHandler(object sender, AfterSelectChangeEventArgs e);

    /// <summary>Settings of a layout or band; kept, and read by the grid where a DataGridView
    /// has the same setting.</summary>
    public class UltraGridOverride
    {
        public Appearance ActiveCellAppearance { get; set; } = new Appearance();
        public Appearance ActiveRowAppearance { get; set; } = new Appearance();
        public Appearance CardAreaAppearance { get; set; } = new Appearance();
        public Appearance CellAppearance { get; set; } = new Appearance();
        public Appearance GroupByRowAppearance { get; set; } = new Appearance();
        public Appearance HeaderAppearance { get; set; } = new Appearance();
        public Appearance RowAppearance { get; set; } = new Appearance();
        public Appearance SelectedRowAppearance { get; set; } = new Appearance();
        public Appearance SummaryFooterAppearance { get; set; } = new Appearance();
        public Appearance SummaryValueAppearance { get; set; } = new Appearance();
        public Appearance TemplateAddRowAppearance { get; set; } = new Appearance();
        public AllowAddNew AllowAddNew { get; set; }
        public AllowColMoving AllowColMoving { get; set; }
        public AllowColSizing AllowColSizing { get; set; }
        public AllowColSwapping AllowColSwapping { get; set; }
        public DefaultableBoolean AllowDelete { get; set; }
        public AllowRowSummaries AllowRowSummaries { get; set; }
        public DefaultableBoolean AllowUpdate { get; set; }
        public UIElementBorderStyle BorderStyleCell { get; set; }
        public UIElementBorderStyle BorderStyleRow { get; set; }
        public CellClickAction CellClickAction { get; set; }
        public int CellPadding { get; set; }
        public ColumnAutoSizeMode ColumnAutoSizeMode { get; set; }
        public int DefaultRowHeight { get; set; }
        public int MinRowHeight { get; set; }
        public FilterUIType FilterUIType { get; set; }
        public FixedRowStyle FixedRowStyle { get; set; }
        public HeaderClickAction HeaderClickAction { get; set; }
        public HeaderStyle HeaderStyle { get; set; }
        public DefaultableBoolean RowSelectors { get; set; }
        public RowSizing RowSizing { get; set; }
        public SelectType SelectTypeCell { get; set; }
        public SelectType SelectTypeCol { get; set; }
        public SelectType SelectTypeRow { get; set; }
        public SummaryDisplayAreas SummaryDisplayArea { get; set; }
        public DefaultableBoolean SummaryFooterCaptionVisible { get; set; }
    }

    /// <summary>
    /// Only kept: no group-by box is shown and rows are never grouped, whatever Hidden says, unlike
    /// the suite's grid.
    /// </summary>
    public class GroupByBox
    {
        public Appearance Appearance { get; set; } = new Appearance();
        public Appearance BandLabelAppearance { get; set; } = new Appearance();
        public Appearance PromptAppearance { get; set; } = new Appearance();
        public UIElementBorderStyle BorderStyle { get; set; }
        public string Prompt { get; set; }
        public bool Hidden { get; set; } = true;
    }

    public class ColumnHeader
    {
        private readonly UltraGridColumn column;
        private string caption;
        private int visiblePosition = -1;

        internal ColumnHeader(UltraGridColumn column) { this.column = column; }
        public string Caption { get { return caption ?? column.Key; } set { caption = value; column.Apply(); } }
        public int VisiblePosition { get { return visiblePosition; } set { visiblePosition = value; column.Apply(); } }
        internal bool HasPosition { get { return visiblePosition >= 0; } }
        public Appearance Appearance { get; set; } = new Appearance();
    }

    public class RowLayoutColumnInfo
    {
        public LabelPosition LabelPosition { get; set; }
        public int OriginX { get; set; }
        public int OriginY { get; set; }
        public int SpanX { get; set; }
        public int SpanY { get; set; }
        public Size PreferredCellSize { get; set; }
        public Size PreferredLabelSize { get; set; }
    }

    /// <summary>A column of a band; applied to the DataGridView column of the same key.</summary>
    public class UltraGridColumn
    {
        private bool hidden;
        private int width;
        private SortIndicator sortIndicator;
        private Activation cellActivation;
        private ColumnStyle style;

        public UltraGridColumn(string key) { Key = key; Header = new ColumnHeader(this); }
        public UltraGridColumn(string key, int visiblePosition, object valueList, int sortIndex, SortIndicator sortIndicator, bool hidden) : this(key)
        {
            Header.VisiblePosition = visiblePosition;
            this.sortIndicator = sortIndicator;
            this.hidden = hidden;
        }

        public string Key { get; }
        internal UltraGridBand Band { get; set; }
        internal DataGridViewColumn GridColumn { get; set; }
        public ColumnHeader Header { get; }
        public RowLayoutColumnInfo RowLayoutColumnInfo { get; } = new RowLayoutColumnInfo();
        public Appearance CellAppearance { get; set; } = new Appearance();
        public AutoCompleteMode AutoCompleteMode { get; set; }
        public CellClickAction CellClickAction { get; set; }
        public string ForceApplyResources { get; set; } = "";
        public string Format { get; set; }
        public ValueList ValueList { get; set; }
        public object Tag { get; set; }
        public int Index { get { return Band == null ? -1 : Band.Columns.IndexOf(this); } }

        public bool Hidden { get { return hidden; } set { hidden = value; Apply(); } }
        public int Width { get { return GridColumn != null ? GridColumn.Width : width; } set { width = value; Apply(); } }
        public Activation CellActivation { get { return cellActivation; } set { cellActivation = value; Apply(); } }
        public ColumnStyle Style { get { return style; } set { style = value; Apply(); } }
        public SortIndicator SortIndicator { get { return sortIndicator; } set { sortIndicator = value; Apply(); } }

        internal bool IsReadOnly
        {
            get { return cellActivation != Activation.AllowEdit || style == ColumnStyle.ReadOnly || CellClickAction == CellClickAction.RowSelect || CellClickAction == CellClickAction.CellSelect; }
        }

        /// <summary>Hands the settings on to the DataGridView column, when there is one.</summary>
        internal void Apply()
        {
            DataGridViewColumn c = GridColumn;
            if (c == null || c.DataGridView == null) return;
            var grid = (UltraGrid)c.DataGridView;
            c.Visible = !hidden;
            if (width > 0) c.Width = width;
            c.HeaderText = Header.Caption;
            if (Header.HasPosition && Header.VisiblePosition < grid.Columns.Count) c.DisplayIndex = Header.VisiblePosition;
            c.ReadOnly = IsReadOnly || grid.IsColumnReadOnlyInSource(Key);
            if (!CellAppearance.BackColor.IsEmpty) c.DefaultCellStyle.BackColor = CellAppearance.BackColor;
            if (!CellAppearance.ForeColor.IsEmpty) c.DefaultCellStyle.ForeColor = CellAppearance.ForeColor;
            if (!string.IsNullOrEmpty(Format)) c.DefaultCellStyle.Format = Format;
            if (sortIndicator == SortIndicator.Disabled) c.SortMode = DataGridViewColumnSortMode.NotSortable;
            else if (sortIndicator == SortIndicator.Ascending || sortIndicator == SortIndicator.Descending)
            {
                if (grid.DataSource != null && grid.SortedColumn != c && c.SortMode != DataGridViewColumnSortMode.NotSortable)
                    grid.Sort(c, sortIndicator == SortIndicator.Ascending ? ListSortDirection.Ascending : ListSortDirection.Descending);
            }
        }
    }

    public class ColumnsCollection : IEnumerable<UltraGridColumn>
    {
        private readonly UltraGridBand band;
        private readonly List<UltraGridColumn> columns = new List<UltraGridColumn>();

        internal ColumnsCollection(UltraGridBand band) { this.band = band; }

        public int Count { get { return columns.Count; } }
        public UltraGridColumn this[int index] { get { return columns[index]; } }
        public UltraGridColumn this[string key]
        {
            get
            {
                UltraGridColumn column = Find(key);
                if (column == null) throw new ArgumentException("Key not found: " + key, nameof(key));
                return column;
            }
        }

        internal UltraGridColumn Find(string key) { return columns.Find(c => string.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase)); }
        public bool Exists(string key) { return Find(key) != null; }
        public int IndexOf(UltraGridColumn column) { return columns.IndexOf(column); }
        public UltraGridColumn Add(string key) { return Add(new UltraGridColumn(key)); }
        internal UltraGridColumn Add(UltraGridColumn column) { column.Band = band; columns.Add(column); return column; }
        public void AddRange(object[] range) { foreach (object column in range) Add((UltraGridColumn)column); }
        public IEnumerator<UltraGridColumn> GetEnumerator() { return columns.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>A summary of a band's column; its settings are kept.</summary>
    public class SummarySettings
    {
        public SummarySettings() { }
        /// <summary>
        /// The custom calculator, band key, indexes and relative flags are dropped. Summaries are
        /// only stored, so no summary values are computed or shown, as the suite's grid would.
        /// </summary>
        public SummarySettings(string key, SummaryType summaryType, object customSummaryCalculator, string sourceColumnKey, int sourceColumnIndex, bool sourceColumnIsRelative,
            string bandKey, int bandIndex, SummaryPosition summaryPosition, string summaryPositionColumnKey, int summaryPositionColumnIndex, bool summaryPositionColumnIsRelative)
        {
            Key = key;
            SummaryType = summaryType;
            SourceColumnKey = sourceColumnKey;
            SummaryPosition = summaryPosition;
            SummaryPositionColumnKey = summaryPositionColumnKey;
        }

        public string Key { get; set; }
        public SummaryType SummaryType { get; set; }
        public string SourceColumnKey { get; set; }
        public SummaryPosition SummaryPosition { get; set; }
        public string SummaryPositionColumnKey { get; set; }
        public string DisplayFormat { get; set; }
        public Appearance Appearance { get; set; } = new Appearance();
        public Appearance GroupBySummaryValueAppearance { get; set; } = new Appearance();
        public SummaryDisplayAreas SummaryDisplayArea { get; set; }
    }

    public class SummarySettingsCollection : List<SummarySettings>
    {
        public void AddRange(SummarySettings[] range) { base.AddRange(range); }
    }

    public class UltraGridBand
    {
        /// <summary>
        /// parentIndex is ignored, and only the first band is bound and shown; the suite shows
        /// child bands of related data under their parent rows.
        /// </summary>
        public UltraGridBand(string key, int parentIndex) { Key = key; Columns = new ColumnsCollection(this); }
        public string Key { get; }
        public ColumnsCollection Columns { get; }
        public UltraGridOverride Override { get; } = new UltraGridOverride();
        public RowLayoutStyle RowLayoutStyle { get; set; }
        public SummarySettingsCollection Summaries { get; } = new SummarySettingsCollection();
        public bool Hidden { get; set; }
        public bool ColHeadersVisible { get; set; } = true;
        public int Index { get; internal set; }
    }

    public class BandsCollection : IEnumerable<UltraGridBand>
    {
        private readonly List<UltraGridBand> bands = new List<UltraGridBand>();
        public int Count { get { return bands.Count; } }
        public UltraGridBand this[int index] { get { return bands[index]; } }
        public UltraGridBand this[string key] { get { return bands.Find(b => b.Key == key); } }
        public void Add(UltraGridBand band) { band.Index = bands.Count; bands.Add(band); }
        public IEnumerator<UltraGridBand> GetEnumerator() { return bands.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>The grid's layout: its bands (the first describes the bound rows), overrides and
    /// settings.</summary>
    public class UltraGridLayout
    {
        private readonly UltraGrid grid;
        private Appearance appearance = new Appearance();

        internal UltraGridLayout(UltraGrid grid)
        {
            this.grid = grid;
            BandsSerializer = new BandsCollection();
        }

        public BandsCollection BandsSerializer { get; }
        public BandsCollection Bands
        {
            get
            {
                if (BandsSerializer.Count == 0) BandsSerializer.Add(new UltraGridBand("Band 0", -1));
                return BandsSerializer;
            }
        }

        public UltraGridOverride Override { get; } = new UltraGridOverride();
        public GroupByBox GroupByBox { get; } = new GroupByBox();
        public Appearance Appearance
        {
            get { return appearance; }
            set { appearance = value ?? new Appearance(); if (!appearance.BackColor.IsEmpty) grid.BackgroundColor = appearance.BackColor; }
        }
        public AutoFitStyle AutoFitStyle { get; set; }
        public UIElementBorderStyle BorderStyle { get; set; }
        public DefaultableBoolean CaptionVisible { get; set; }
        public int MaxColScrollRegions { get; set; }
        public int MaxRowScrollRegions { get; set; }
        public RowConnectorStyle RowConnectorStyle { get; set; }
        public ScrollBounds ScrollBounds { get; set; }
        public ScrollStyle ScrollStyle { get; set; }
        public TabNavigation TabNavigation { get; set; }
        public ViewStyle ViewStyle { get; set; }
        public UltraGrid Grid { get { return grid; } }

        /// <summary>The grid's surface: the element under a point knows its row and column.</summary>
        public UIElement UIElement { get { return new UIElement(grid.ElementFromPoint, null); } }
    }

    /// <summary>A cell: reads and writes the bound value of its row and column.</summary>
    public class UltraGridCell
    {
        private Appearance appearance;
        private ColumnStyle style;
        private EmbeddableEditorBase editor;

        internal UltraGridCell(UltraGridRow row, UltraGridColumn column) { Row = row; Column = column; }

        public UltraGridRow Row { get; }
        public UltraGridColumn Column { get; }
        internal DataGridViewCell GridCell { get { return Row.GridRow.Cells[Column.GridColumn.Index]; } }

        public object Value
        {
            get
            {
                if (Row.GridRow.DataBoundItem is DataRowView view && view.Row.Table.Columns.Contains(Column.GridColumn.DataPropertyName ?? ""))
                    return view.Row[Column.GridColumn.DataPropertyName];
                return GridCell.Value;
            }
            set
            {
                if (Row.GridRow.DataBoundItem is DataRowView view && view.Row.Table.Columns.Contains(Column.GridColumn.DataPropertyName ?? ""))
                {
                    view.Row[Column.GridColumn.DataPropertyName] = value ?? DBNull.Value;
                    Row.Grid.RaiseAfterCellUpdate(this);
                }
                else GridCell.Value = value;
            }
        }

        public string Text { get { return Convert.ToString(GridCell.FormattedValue); } }
        public bool Selected { get { return GridCell.Selected; } set { GridCell.Selected = value; } }
        /// <summary>
        /// Only NoEdit or AllowEdit comes back: ActivateOnly or Disabled set here reads back as
        /// NoEdit, and such a cell stays selectable, whereas the suite keeps the activation that
        /// was set.
        /// </summary>
        public Activation Activation { get { return GridCell.ReadOnly ? Activation.NoEdit : Activation.AllowEdit; } set { GridCell.ReadOnly = value != Activation.AllowEdit; } }

        public Appearance Appearance
        {
            get
            {
                if (appearance == null)
                {
                    appearance = new Appearance();
                    appearance.Changed += (s, e) => ApplyAppearance();
                }
                return appearance;
            }
            set { appearance = value; ApplyAppearance(); }
        }

        private void ApplyAppearance()
        {
            DataGridViewCellStyle cellStyle = GridCell.Style;
            cellStyle.BackColor = appearance.BackColor;
            cellStyle.ForeColor = appearance.ForeColor;
            switch (appearance.TextHAlign)
            {
                case HAlign.Right: cellStyle.Alignment = DataGridViewContentAlignment.MiddleRight; break;
                case HAlign.Center: cellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter; break;
                case HAlign.Left: cellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft; break;
                default: cellStyle.Alignment = DataGridViewContentAlignment.NotSet; break;
            }
            Font font = Row.Grid.Font;
            cellStyle.Font = appearance.IsBold ? new Font(font, FontStyle.Bold) : null;
        }

        public ColumnStyle Style
        {
            get { return style; }
            set
            {
                bool wasReadOnly = style == ColumnStyle.ReadOnly;
                style = value;
                if (value == ColumnStyle.ReadOnly) GridCell.ReadOnly = true;
                else if (wasReadOnly) GridCell.ReadOnly = false;
            }
        }

        /// <summary>The editor of this cell: a combo editor shows a DataGridViewComboBoxCell with
        /// its value list, a check editor a check box cell; the others set the value type.</summary>
        public EmbeddableEditorBase Editor
        {
            get { return editor; }
            set
            {
                editor = value;
                DataGridViewCell current = GridCell;
                DataGridViewCell replacement = null;
                if (value is EditorWithCombo)
                {
                    var combo = current as DataGridViewComboBoxCell ?? new DataGridViewComboBoxCell();
                    combo.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox;
                    combo.Items.Clear();
                    object currentValue = Value;
                    if (value.Settings.ValueList != null)
                        foreach (ValueListItem item in value.Settings.ValueList.ValueListItems) combo.Items.Add(item.DataValue);
                    if (currentValue != null && !(currentValue is DBNull) && !combo.Items.Contains(currentValue)) combo.Items.Add(currentValue);
                    replacement = combo;
                }
                else if (value is CheckEditor check)
                    replacement = current as DataGridViewCheckBoxCell ?? new CheckCell { ThreeState = check.ThreeState };
                else if (!(current is DataGridViewTextBoxCell))
                    replacement = new DataGridViewTextBoxCell();
                if (replacement != null && replacement != current)
                {
                    bool readOnly = current.ReadOnly;
                    Row.GridRow.Cells[Column.GridColumn.Index] = replacement;
                    replacement.ReadOnly = readOnly;
                }
                if (value != null && value.Settings.DataType != null && value.Settings.DataType != typeof(object))
                    GridCell.ValueType = value.Settings.DataType;
            }
        }
    }

    public class CellsCollection
    {
        private readonly UltraGridRow row;
        private readonly Dictionary<UltraGridColumn, UltraGridCell> cells = new Dictionary<UltraGridColumn, UltraGridCell>();

        internal CellsCollection(UltraGridRow row) { this.row = row; }

        public int Count { get { return row.Grid.Columns.Count; } }
        public UltraGridCell this[string key] { get { return Get(row.Grid.DisplayLayout.Bands[0].Columns[key]); } }
        public UltraGridCell this[int index] { get { return Get(row.Grid.BandColumn(row.Grid.Columns[index])); } }
        public UltraGridCell this[UltraGridColumn column] { get { return Get(column); } }
        public bool Exists(string key) { return row.Grid.DisplayLayout.Bands[0].Columns.Exists(key); }

        private UltraGridCell Get(UltraGridColumn column)
        {
            UltraGridCell cell;
            if (!cells.TryGetValue(column, out cell)) cells[column] = cell = new UltraGridCell(row, column);
            return cell;
        }
    }

    /// <summary>A row of the grid: one DataGridView row.</summary>
    public class UltraGridRow
    {
        private Appearance appearance;

        internal UltraGridRow(UltraGrid grid, DataGridViewRow gridRow) { Grid = grid; GridRow = gridRow; Cells = new CellsCollection(this); }

        internal UltraGrid Grid { get; }
        internal DataGridViewRow GridRow { get; }
        public CellsCollection Cells { get; }
        public UltraGridBand Band { get { return Grid.DisplayLayout.Bands[0]; } }
        public int Index { get { return GridRow.Index; } }
        public bool Hidden { get { return !GridRow.Visible; } set { GridRow.Visible = !value; } }
        public object Tag { get { return GridRow.Tag; } set { GridRow.Tag = value; } }
        public object ListObject { get { return GridRow.DataBoundItem; } }

        /// <summary>The index of the row's object in the bound list (not changed by sorting).</summary>
        public int ListIndex
        {
            get
            {
                object item = GridRow.DataBoundItem;
                if (item is DataRowView view) return view.Row.Table.Rows.IndexOf(view.Row);
                if (item != null && Grid.BoundList != null) return Grid.BoundList.IndexOf(item);
                return GridRow.Index;
            }
        }

        public bool Selected { get { return GridRow.Selected; } set { GridRow.Selected = value; } }

        public bool Activated
        {
            get { return Grid.CurrentRow == GridRow; }
            set
            {
                if (!value) return;
                DataGridViewCell cell = GridRow.Cells.Cast<DataGridViewCell>().FirstOrDefault(c => c.Visible);
                if (cell != null) Grid.CurrentCell = cell;
            }
        }

        public Appearance Appearance
        {
            get
            {
                if (appearance == null)
                {
                    appearance = new Appearance();
                    appearance.Changed += (s, e) => { GridRow.DefaultCellStyle.BackColor = appearance.BackColor; GridRow.DefaultCellStyle.ForeColor = appearance.ForeColor; };
                }
                return appearance;
            }
        }

        public void Delete() { Delete(false); }
        /// <summary>
        /// displayPrompt is ignored, so no confirmation is asked, unlike the suite when it is true.
        /// </summary>
        public bool Delete(bool displayPrompt) { if (GridRow.IsNewRow) return false; Grid.Rows.GridRows.Remove(GridRow); return true; }
        public void Refresh() { Grid.InvalidateRow(GridRow.Index); }
    }

    public class RowsCollection : IEnumerable
    {
        private readonly UltraGrid grid;

        internal RowsCollection(UltraGrid grid) { this.grid = grid; }

        internal DataGridViewRowCollection GridRows { get { return grid.BaseRows; } }

        public int Count { get { return GridRows.Cast<DataGridViewRow>().Count(r => !r.IsNewRow); } }
        public UltraGridRow this[int index] { get { return grid.Wrap(GridRows[index]); } }
        public UltraGridBand Band { get { return grid.DisplayLayout.Bands[0]; } }
        public UltraGridRow GetRowWithListIndex(int listIndex) { return this.Cast<UltraGridRow>().FirstOrDefault(r => r.ListIndex == listIndex); }

        public IEnumerator GetEnumerator()
        {
            return GridRows.Cast<DataGridViewRow>().Where(r => !r.IsNewRow).Select(r => grid.Wrap(r)).ToList().GetEnumerator();
        }
    }

    public class SelectedRowsCollection : IEnumerable
    {
        private readonly UltraGrid grid;

        internal SelectedRowsCollection(UltraGrid grid) { this.grid = grid; }

        private List<UltraGridRow> Rows
        {
            get { return grid.SelectedRows.Cast<DataGridViewRow>().Where(r => !r.IsNewRow).OrderBy(r => r.Index).Select(r => grid.Wrap(r)).ToList(); }
        }

        public int Count { get { return Rows.Count; } }
        public UltraGridRow this[int index] { get { return Rows[index]; } }
        public void Clear() { grid.ClearSelection(); }
        public void Add(UltraGridRow row) { row.Selected = true; }
        public IEnumerator GetEnumerator() { return Rows.GetEnumerator(); }
    }

    /// <summary>A check box cell that shows a stored number (a smallint 0/-1 of the database) as
    /// unchecked/checked, as the check editor does; Mono's cell shows any value that is neither
    /// bool nor CheckState as indeterminate, and a click on it starts from there.</summary>
    internal class CheckCell : DataGridViewCheckBoxCell
    {
        private static bool IsNumber(object value) { return value is IConvertible && !(value is bool) && !(value is Enum) && !(value is string) && !(value is DBNull); }

        protected override void Paint(Graphics graphics, Rectangle clipBounds, Rectangle cellBounds, int rowIndex, DataGridViewElementStates elementState, object value, object formattedValue, string errorText, DataGridViewCellStyle cellStyle, DataGridViewAdvancedBorderStyle advancedBorderStyle, DataGridViewPaintParts paintParts)
        {
            bool number = IsNumber(value) && (paintParts & DataGridViewPaintParts.ContentForeground) != 0;
            base.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, number ? paintParts & ~DataGridViewPaintParts.ContentForeground : paintParts);
            if (number)
                CheckBoxRenderer.DrawCheckBox(graphics, new Point(cellBounds.X + (cellBounds.Width - 13) / 2, cellBounds.Y + (cellBounds.Height - 13) / 2),
                    Convert.ToDouble(value) != 0 ? System.Windows.Forms.VisualStyles.CheckBoxState.CheckedNormal : System.Windows.Forms.VisualStyles.CheckBoxState.UncheckedNormal);
        }

        protected override void OnContentClick(DataGridViewCellEventArgs e)
        {
            if (!ReadOnly && IsNumber(Value)) Value = Convert.ToDouble(Value) != 0;
            base.OnContentClick(e);
        }
    }

    public class Selected
    {
        internal Selected(UltraGrid grid) { Rows = new SelectedRowsCollection(grid); }
        public SelectedRowsCollection Rows { get; }
    }

    /// <summary>The grid: a DataGridView bound to the DataSource (a DataTable, DataSet with
    /// DataMember, UltraDataSource or list).</summary>
    public class UltraGrid : DataGridView, ISupportInitialize
    {
        private readonly Dictionary<DataGridViewRow, UltraGridRow> rows = new Dictionary<DataGridViewRow, UltraGridRow>();
        private IBindingList watchedList;
        private readonly HashSet<DataGridViewRow> pendingRows = new HashSet<DataGridViewRow>();
        private bool layoutRaised;
        private int updating;

        public UltraGrid()
        {
            DisplayLayout = new UltraGridLayout(this);
            Rows = new RowsCollection(this);
            Selected = new Selected(this);
            AllowUserToAddRows = false;
            AllowUserToDeleteRows = false;
            AllowUserToResizeRows = false;
            SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            RowHeadersVisible = false;
            BackgroundColor = SystemColors.Window;
            EditMode = DataGridViewEditMode.EditOnEnter;
            DataBindingComplete += OnBindingComplete;
            CellDoubleClick += OnCellDoubleClick;
            // Always reports UltraGridRow as the selected type, also when cells are selected; the
            // suite reports the type of the objects whose selection changed.
            SelectionChanged += (s, e) => AfterSelectChange?.Invoke(this, new AfterSelectChangeEventArgs(typeof(UltraGridRow)));
            CellValidating += OnCellValidating;
            CellValueChanged += (s, e) => { if (e.RowIndex >= 0 && e.ColumnIndex >= 0) RaiseAfterCellUpdate(Wrap(BaseRows[e.RowIndex]).Cells[e.ColumnIndex]); };
            CurrentCellDirtyStateChanged += (s, e) => { if (CurrentCell is DataGridViewCheckBoxCell || CurrentCell is DataGridViewComboBoxCell) CommitEdit(DataGridViewDataErrorContexts.Commit); };
            DataError += (s, e) => { e.ThrowException = false; };
            CellFormatting += OnCellFormatting;
        }

        public UltraGridLayout DisplayLayout { get; }
        public new RowsCollection Rows { get; }
        internal DataGridViewRowCollection BaseRows { get { return base.Rows; } }
        public Selected Selected { get; }

        public event InitializeLayoutEventHandler InitializeLayout;
        public event InitializeRowEventHandler InitializeRow;
        public event BeforeCellUpdateEventHandler BeforeCellUpdate;
        public event CellEventHandler AfterCellUpdate;
        public event DoubleClickRowEventHandler DoubleClickRow;
        public event DoubleClickCellEventHandler DoubleClickCell;
        public event AfterSelectChangeEventHandler AfterSelectChange;

        public new object DataSource
        {
            get { return base.DataSource; }
            set { layoutRaised = false; rows.Clear(); base.DataSource = value; }
        }

        public void SetDataBinding(object dataSource, string dataMember) { DataMember = dataMember ?? ""; DataSource = dataSource; }

        internal IList BoundList
        {
            get
            {
                object source = DataSource;
                if (source is IListSource listSource)
                {
                    IList list = listSource.GetList();
                    if (listSource.ContainsListCollection && !string.IsNullOrEmpty(DataMember) && source is DataSet set && set.Tables.Contains(DataMember))
                        return set.Tables[DataMember].DefaultView;
                    return list;
                }
                return source as IList;
            }
        }

        internal bool IsColumnReadOnlyInSource(string key)
        {
            if (DisplayLayout.Override.AllowUpdate == DefaultableBoolean.False) return true;
            if (DisplayLayout.Override.CellClickAction == CellClickAction.RowSelect || DisplayLayout.Override.CellClickAction == CellClickAction.CellSelect) return true;
            if (DataSource is UltraDataSource source)
                return source.ReadOnly || (source.Band.Columns.Exists(key) && source.Band.Columns[key].ReadOnly == DefaultableBoolean.True);
            return false;
        }

        internal UltraGridRow Wrap(DataGridViewRow row)
        {
            UltraGridRow wrapper;
            if (!rows.TryGetValue(row, out wrapper)) rows[row] = wrapper = new UltraGridRow(this, row);
            return wrapper;
        }

        internal UltraGridColumn BandColumn(DataGridViewColumn column)
        {
            ColumnsCollection columns = DisplayLayout.Bands[0].Columns;
            string key = string.IsNullOrEmpty(column.DataPropertyName) ? column.Name : column.DataPropertyName;
            UltraGridColumn bandColumn = columns.Find(key) ?? columns.Add(key);
            bandColumn.GridColumn = column;
            return bandColumn;
        }

        /// <summary>After binding: the band's columns meet the DataGridView's, the layout
        /// settings are applied, InitializeLayout and then InitializeRow for each row are raised.</summary>
        private void OnBindingComplete(object sender, DataGridViewBindingCompleteEventArgs e)
        {
            if (e.ListChangedType != ListChangedType.Reset) return;
            ColumnsCollection bandColumns = DisplayLayout.Bands[0].Columns;
            foreach (UltraGridColumn bandColumn in bandColumns.ToList())
                if (!Columns.Cast<DataGridViewColumn>().Any(c => string.Equals(c.DataPropertyName, bandColumn.Key, StringComparison.OrdinalIgnoreCase)) && !Columns.Contains(bandColumn.Key))
                    Columns.Add(new DataGridViewTextBoxColumn { Name = bandColumn.Key, HeaderText = bandColumn.Key });
            foreach (DataGridViewColumn column in Columns) BandColumn(column);
            ApplyLayout();
            WatchList();
            ClearSelection();
            if (!layoutRaised)
            {
                layoutRaised = true;
                InitializeLayout?.Invoke(this, new InitializeLayoutEventArgs(DisplayLayout));
            }
            pendingRows.Clear();
            foreach (UltraGridRow row in Rows) InitializeRow?.Invoke(this, new InitializeRowEventArgs(row, false));
        }

        private void ApplyLayout()
        {
            UltraGridOverride settings = DisplayLayout.Override;
            MultiSelect = settings.SelectTypeRow == SelectType.Extended || settings.SelectTypeRow == SelectType.ExtendedAutoDrag || settings.SelectTypeRow == SelectType.Default;
            // Only a template or fixed add row is shown; Yes lets code add rows (an add row under Mono
            // also loses rows that code adds to the bound list).
            AllowUserToAddRows = settings.AllowAddNew > AllowAddNew.Yes && !(DataSource is UltraDataSource uds && uds.ReadOnly);
            AllowUserToDeleteRows = settings.AllowDelete != DefaultableBoolean.False && settings.AllowUpdate != DefaultableBoolean.False;
            AllowUserToResizeColumns = settings.AllowColSizing != AllowColSizing.None;
            AllowUserToOrderColumns = settings.AllowColMoving != AllowColMoving.NotAllowed && settings.AllowColMoving != AllowColMoving.Default;
            RowHeadersVisible = settings.RowSelectors == DefaultableBoolean.True;
            ColumnHeadersVisible = DisplayLayout.Bands[0].ColHeadersVisible;
            if (settings.SelectedRowAppearance != null && !settings.SelectedRowAppearance.BackColor.IsEmpty)
            {
                DefaultCellStyle.SelectionBackColor = settings.SelectedRowAppearance.BackColor;
                if (!settings.SelectedRowAppearance.ForeColor.IsEmpty) DefaultCellStyle.SelectionForeColor = settings.SelectedRowAppearance.ForeColor;
            }
            if (DisplayLayout.Override.DefaultRowHeight > 0) RowTemplate.Height = DisplayLayout.Override.DefaultRowHeight;
            foreach (UltraGridColumn column in DisplayLayout.Bands[0].Columns) column.Apply();
            switch (DisplayLayout.AutoFitStyle)
            {
                case AutoFitStyle.ResizeAllColumns:
                    AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
                    break;
                case AutoFitStyle.ExtendLastColumn:
                    AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None;
                    DataGridViewColumn last = Columns.GetLastColumn(DataGridViewElementStates.Visible, DataGridViewElementStates.None);
                    if (last != null) last.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
                    break;
            }
        }

        /// <summary>Rows added or changed in the bound list get InitializeRow, as the suite does.</summary>
        private void WatchList()
        {
            IBindingList list = BoundList as IBindingList;
            if (list == watchedList) return;
            if (watchedList != null) watchedList.ListChanged -= OnListChanged;
            watchedList = list;
            if (list != null) list.ListChanged += OnListChanged;
        }

        /// <summary>A row added to the list is initialized once the adding code is done (as the
        /// suite creates its rows when they are first shown), a changed row again at once.</summary>
        private void OnListChanged(object sender, ListChangedEventArgs e)
        {
            if (e.NewIndex < 0 || e.NewIndex >= BaseRows.Count || BaseRows[e.NewIndex].IsNewRow) return;
            // The DataGridView selects the first row it gets; the suite selects none.
            if (e.ListChangedType == ListChangedType.ItemAdded && BaseRows.Count == 1) ClearSelection();
            if (InitializeRow == null) return;
            DataGridViewRow row = BaseRows[e.NewIndex];
            if (e.ListChangedType == ListChangedType.ItemAdded)
            {
                pendingRows.Add(row);
                if (IsHandleCreated && pendingRows.Count == 1) BeginInvoke(new MethodInvoker(InitializePendingRows));
            }
            else if (e.ListChangedType == ListChangedType.ItemChanged && updating == 0 && !pendingRows.Contains(row))
                InitializeRow(this, new InitializeRowEventArgs(Wrap(row), true));
        }

        private void InitializePendingRows()
        {
            List<DataGridViewRow> pending = pendingRows.ToList();
            pendingRows.Clear();
            foreach (DataGridViewRow row in pending)
                if (row.DataGridView == this && row.Index >= 0) InitializeRow?.Invoke(this, new InitializeRowEventArgs(Wrap(row), false));
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            if (pendingRows.Count > 0) BeginInvoke(new MethodInvoker(InitializePendingRows));
        }

        internal void RaiseAfterCellUpdate(UltraGridCell cell) { AfterCellUpdate?.Invoke(this, new CellEventArgs(cell)); }

        private void OnCellValidating(object sender, DataGridViewCellValidatingEventArgs e)
        {
            if (BeforeCellUpdate == null || e.RowIndex < 0 || e.ColumnIndex < 0 || (!IsCurrentCellDirty && !IsCurrentCellInEditMode)) return;
            if (Convert.ToString(e.FormattedValue) == Convert.ToString(BaseRows[e.RowIndex].Cells[e.ColumnIndex].FormattedValue)) return;
            var args = new BeforeCellUpdateEventArgs(Wrap(BaseRows[e.RowIndex]).Cells[e.ColumnIndex], e.FormattedValue);
            BeforeCellUpdate(this, args);
            if (args.Cancel) { e.Cancel = true; CancelEdit(); }
        }

        /// <summary>A combo cell shows the text of its value's item.</summary>
        private void OnCellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            if (e.RowIndex < 0 || e.ColumnIndex < 0) return;
            // An empty picture cell shows nothing (Mono's grid fails painting a DBNull image).
            if (e.Value is DBNull && BaseRows[e.RowIndex].Cells[e.ColumnIndex] is DataGridViewImageCell) { e.Value = null; e.FormattingApplied = true; return; }
            if (!(BaseRows[e.RowIndex].Cells[e.ColumnIndex] is DataGridViewComboBoxCell)) return;
            ValueListItem item = (Wrap(BaseRows[e.RowIndex]).Cells[e.ColumnIndex].Editor as EditorWithCombo)?.Owner.Settings.ValueList?.FindByDataValue(e.Value);
            if (item != null) { e.Value = item.DisplayText; e.FormattingApplied = true; }
        }

        private void OnCellDoubleClick(object sender, DataGridViewCellEventArgs e)
        {
            if (e.RowIndex < 0 || BaseRows[e.RowIndex].IsNewRow) return;
            UltraGridRow row = Wrap(BaseRows[e.RowIndex]);
            DoubleClickRow?.Invoke(this, new DoubleClickRowEventArgs(row, e.ColumnIndex < 0 ? RowArea.RowSelectorArea : RowArea.Cells));
            if (e.ColumnIndex >= 0) DoubleClickCell?.Invoke(this, new DoubleClickCellEventArgs(row.Cells[e.ColumnIndex]));
        }

        internal UIElement ElementFromPoint(Point point)
        {
            HitTestInfo hit = HitTest(point.X, point.Y);
            UltraGridRow row = hit.RowIndex >= 0 && !BaseRows[hit.RowIndex].IsNewRow ? Wrap(BaseRows[hit.RowIndex]) : null;
            UltraGridColumn column = hit.ColumnIndex >= 0 ? BandColumn(Columns[hit.ColumnIndex]) : null;
            return new UIElement(ElementFromPoint, type =>
            {
                if (type == typeof(UltraGridRow)) return row;
                if (type == typeof(UltraGridColumn)) return column;
                if (type == typeof(UltraGridCell)) return row != null && column != null ? row.Cells[column] : null;
                return null;
            });
        }

        public void BeginUpdate() { updating++; SuspendLayout(); }
        public void EndUpdate() { if (updating > 0) updating--; ResumeLayout(); if (updating == 0) { InitializePendingRows(); Invalidate(); } }

        /// <summary>Deletes the selected rows from the grid and its bound list.</summary>
        public void DeleteSelectedRows() { DeleteSelectedRows(true); }
        /// <summary>
        /// displayPrompt is ignored here, so the parameterless overload, which passes true, deletes
        /// without the confirmation the suite asks for.
        /// </summary>
        public void DeleteSelectedRows(bool displayPrompt)
        {
            foreach (DataGridViewRow row in SelectedRows.Cast<DataGridViewRow>().Where(r => !r.IsNewRow).ToList())
            {
                rows.Remove(row);
                // A bound row goes from its list (the grid follows); taking it out of the grid alone would leave the list behind the shown rows.
                object item = row.DataBoundItem;
                if (item is DataRowView view) view.Delete();
                else if (item != null && BoundList != null) BoundList.Remove(item);
                else base.Rows.Remove(row);
            }
        }

        public UltraGridRow ActiveRow
        {
            get { return CurrentRow == null || CurrentRow.IsNewRow ? null : Wrap(CurrentRow); }
            set { if (value != null) value.Activated = true; }
        }

        public bool UseAppStyling { get; set; } = true;
        public bool UseOsThemes { get; set; }

        public void BeginInit() { }
        public void EndInit() { }
    }
}

namespace Infragistics.Win.UltraWinGrid.ExcelExport
{
    /// <summary>Writes a grid's visible columns and rows into a SpreadsheetML (Excel 2003 XML)
    /// workbook, which Excel and LibreOffice open.</summary>
    public class UltraGridExcelExporter : Component
    {
        public UltraGridExcelExporter() { }
        public UltraGridExcelExporter(IContainer container) { container?.Add(this); }

        public void Export(UltraGrid grid, string fileName)
        {
            List<DataGridViewColumn> columns = grid.Columns.Cast<DataGridViewColumn>().Where(c => c.Visible && !(c is DataGridViewImageColumn)).OrderBy(c => c.DisplayIndex).ToList();
            var ss = System.Xml.Linq.XNamespace.Get("urn:schemas-microsoft-com:office:spreadsheet");
            var table = new System.Xml.Linq.XElement(ss + "Table");
            table.Add(new System.Xml.Linq.XElement(ss + "Row", columns.Select(c => Cell(ss, c.HeaderText))));
            foreach (UltraGridRow row in grid.Rows)
            {
                if (row.Hidden) continue;
                table.Add(new System.Xml.Linq.XElement(ss + "Row", columns.Select(c => Cell(ss, row.Cells[c.Index].Value))));
            }
            var doc = new System.Xml.Linq.XDocument(
                new System.Xml.Linq.XDeclaration("1.0", "utf-8", null),
                new System.Xml.Linq.XProcessingInstruction("mso-application", "progid=\"Excel.Sheet\""),
                new System.Xml.Linq.XElement(ss + "Workbook",
                    new System.Xml.Linq.XAttribute(System.Xml.Linq.XNamespace.Xmlns + "ss", ss.NamespaceName),
                    new System.Xml.Linq.XElement(ss + "Worksheet", new System.Xml.Linq.XAttribute(ss + "Name", "Sheet1"), table)));
            doc.Save(fileName);
        }

        private static System.Xml.Linq.XElement Cell(System.Xml.Linq.XNamespace ss, object value)
        {
            string type = "String";
            string text;
            if (value == null || value is DBNull) text = "";
            else if (value is DateTime date) { type = "DateTime"; text = date.ToString("yyyy-MM-ddTHH:mm:ss", System.Globalization.CultureInfo.InvariantCulture); }
            else if (value is bool flag) { type = "Boolean"; text = flag ? "1" : "0"; }
            else if (value is sbyte || value is byte || value is short || value is ushort || value is int || value is uint || value is long || value is ulong || value is float || value is double || value is decimal)
            { type = "Number"; text = Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture); }
            else text = value.ToString();
            return new System.Xml.Linq.XElement(ss + "Cell", new System.Xml.Linq.XElement(ss + "Data", new System.Xml.Linq.XAttribute(ss + "Type", type), text));
        }
    }
}

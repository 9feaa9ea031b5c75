// Stand-in for Infragistics.Win.UltraWinDataSource (Infragistics WinForms suite): the data source
// keeps its rows in a DataTable, which grids bind to.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;

namespace Infragistics.Win.UltraWinDataSource
{
    /// <summary>A bindable in-memory table: Band.Columns describe it, Rows hold the values.</summary>
    public class UltraDataSource : Component, IListSource, ISupportInitialize
    {
        public UltraDataSource() { Band = new UltraDataBand(this, "Band 0"); Rows = new UltraDataRowsCollection(this); }
        public UltraDataSource(IContainer container) : this() { container?.Add(this); }

        internal DataTable Table { get; } = new DataTable("Band 0");

        public UltraDataBand Band { get; }
        public UltraDataRowsCollection Rows { get; }
        /// <summary>Whether grids that show the source let the user edit it.</summary>
        public bool ReadOnly { get; set; }
        public bool AllowAdd { get; set; } = true;
        public bool AllowDelete { get; set; } = true;

        public bool ContainsListCollection { get { return false; } }
        public IList GetList() { return Table.DefaultView; }

        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>
    /// Only the one root band exists here. Unlike Infragistics, where a band can hold child bands
    /// and rows can hold child rows, this stub keeps all data flat in one table.
    /// </summary>
    public class UltraDataBand
    {
        internal UltraDataBand(UltraDataSource source, string key) { Key = key; Columns = new UltraDataColumnsCollection(source); }
        public string Key { get; set; }
        public UltraDataColumnsCollection Columns { get; }
    }

    /// <summary>A column of the source; one DataColumn of its table.</summary>
    public class UltraDataColumn
    {
        public UltraDataColumn(string key) { Column = new DataColumn(key, typeof(string)); }
        internal DataColumn Column { get; }
        public string Key { get { return Column.ColumnName; } set { Column.ColumnName = value; } }
        public Type DataType { get { return Column.DataType; } set { Column.DataType = value; } }
        /// <summary>Whether grids let the user edit the column; code may still set its values.</summary>
        public DefaultableBoolean ReadOnly { get; set; }
        public object DefaultValue { get { return Column.DefaultValue; } set { Column.DefaultValue = value ?? DBNull.Value; } }
        public bool AllowDBNull { get { return Column.AllowDBNull; } set { Column.AllowDBNull = value; } }
        public object Tag { get; set; }
    }

    public class UltraDataColumnsCollection : IEnumerable<UltraDataColumn>
    {
        private readonly UltraDataSource source;
        private readonly List<UltraDataColumn> columns = new List<UltraDataColumn>();

        internal UltraDataColumnsCollection(UltraDataSource source) { this.source = source; }

        public int Count { get { return columns.Count; } }
        public UltraDataColumn this[int index] { get { return columns[index]; } }
        public UltraDataColumn this[string key]
        {
            get
            {
                UltraDataColumn column = columns.Find(c => string.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase));
                if (column == null) throw new ArgumentException("Key not found: " + key, nameof(key));
                return column;
            }
        }

        public bool Exists(string key) { return columns.Exists(c => string.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase)); }

        public UltraDataColumn Add(UltraDataColumn column) { source.Table.Columns.Add(column.Column); columns.Add(column); return column; }
        public UltraDataColumn Add(string key) { return Add(new UltraDataColumn(key)); }
        public UltraDataColumn Add(string key, Type dataType) { var column = new UltraDataColumn(key) { DataType = dataType }; return Add(column); }
        public void AddRange(object[] range) { foreach (object column in range) Add((UltraDataColumn)column); }
        public void Remove(UltraDataColumn column) { source.Table.Columns.Remove(column.Column); columns.Remove(column); }
        public void Clear() { source.Table.Rows.Clear(); source.Table.Columns.Clear(); columns.Clear(); }
        public IEnumerator<UltraDataColumn> GetEnumerator() { return columns.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>A row of the source; one DataRow of its table. Values read back as stored (DBNull as DBNull).</summary>
    public class UltraDataRow
    {
        internal UltraDataRow(UltraDataSource source, DataRow row) { Source = source; Row = row; }
        internal UltraDataSource Source { get; }
        internal DataRow Row { get; }

        public object this[string key] { get { return Row[key]; } set { Row[key] = value ?? DBNull.Value; } }
        public object this[int index] { get { return Row[index]; } set { Row[index] = value ?? DBNull.Value; } }
        public object this[UltraDataColumn column] { get { return this[column.Key]; } set { this[column.Key] = value; } }

        public object GetCellValue(string key) { return this[key]; }
        public void SetCellValue(string key, object value) { this[key] = value; }
        public int Index { get { return Source.Table.Rows.IndexOf(Row); } }
        public object Tag { get; set; }
    }

    public class UltraDataRowsCollection : IEnumerable
    {
        private readonly UltraDataSource source;
        private readonly Dictionary<DataRow, UltraDataRow> wrappers = new Dictionary<DataRow, UltraDataRow>();

        internal UltraDataRowsCollection(UltraDataSource source) { this.source = source; }

        internal UltraDataRow Wrap(DataRow row)
        {
            UltraDataRow wrapper;
            if (!wrappers.TryGetValue(row, out wrapper)) wrappers[row] = wrapper = new UltraDataRow(source, row);
            return wrapper;
        }

        public int Count { get { return source.Table.Rows.Count; } }
        public UltraDataRow this[int index] { get { return Wrap(source.Table.Rows[index]); } }

        /// <summary>Adds an empty row (its rows stay in the Added state, so a delete takes them out at once).</summary>
        public UltraDataRow Add() { return Add(null); }
        public UltraDataRow Add(object[] values)
        {
            DataRow row = source.Table.NewRow();
            if (values != null) row.ItemArray = values;
            source.Table.Rows.Add(row);
            return Wrap(row);
        }
        public UltraDataRow Insert(int index) { DataRow row = source.Table.NewRow(); source.Table.Rows.InsertAt(row, index); return Wrap(row); }
        public int IndexOf(UltraDataRow row) { return row == null ? -1 : source.Table.Rows.IndexOf(row.Row); }
        public void RemoveAt(int index) { Remove(this[index]); }
        public void Remove(UltraDataRow row) { wrappers.Remove(row.Row); source.Table.Rows.Remove(row.Row); }
        public void Clear() { source.Table.Rows.Clear(); wrappers.Clear(); }
        public void SetCount(int count) { while (Count > count) RemoveAt(Count - 1); while (Count < count) Add(); }
        public IEnumerator GetEnumerator()
        {
            var rows = new List<UltraDataRow>();
            foreach (DataRow row in source.Table.Rows) rows.Add(Wrap(row));
            return rows.GetEnumerator();
        }
    }
}

using System;
using System.Data;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace renralin.core.SQL
{
    /// <summary>
    /// LINQ to SQL context of the app.box database (the tables this part reads).
    /// </summary>
    public class applicationDataContext : DataContext
    {
        public applicationDataContext(IDbConnection connection) : base(connection) { }

        public Table<APP_Layouts> APP_Layouts => GetTable<APP_Layouts>();
    }

    /// <summary>
    /// A saved layout: one row per user (empty for the shared default), namespace and element. An
    /// update is found by its ID alone; the last save wins.
    /// </summary>
    [Table(Name = "APP_Layouts")]
    public class APP_Layouts
    {
        [Column(IsPrimaryKey = true, IsDbGenerated = true, AutoSync = AutoSync.OnInsert, DbType = "Int NOT NULL IDENTITY")]
        public int ID { get; set; }

        [Column(DbType = "NVarChar(50) NOT NULL", CanBeNull = false, UpdateCheck = UpdateCheck.Never)]
        public string User { get; set; }

        [Column(DbType = "NVarChar(200) NOT NULL", CanBeNull = false, UpdateCheck = UpdateCheck.Never)]
        public string Namespace { get; set; }

        [Column(DbType = "NVarChar(100) NOT NULL", CanBeNull = false, UpdateCheck = UpdateCheck.Never)]
        public string Element { get; set; }

        [Column(DbType = "NVarChar(100)", UpdateCheck = UpdateCheck.Never)]
        public string TypeName { get; set; }

        [Column(DbType = "DateTime", UpdateCheck = UpdateCheck.Never)]
        public DateTime? Date { get; set; }

        [Column(DbType = "NVarChar(MAX)", UpdateCheck = UpdateCheck.Never)]
        public string Layout { get; set; }
    }
}

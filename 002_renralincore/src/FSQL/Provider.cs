/*
 * Maps a class T onto one database table by reflection and builds parameterised INSERT, SELECT,
 * UPDATE and DELETE statements that it passes to a connection object. The constructor runs a fixed
 * chain of setters over the ProviderConstructor settings: table and tan names, the primary key
 * list, the read-write properties, the key and Mandant properties, the non-key data fields, and
 * finally a check that throws when a configured key has no matching property. Later setters read
 * fields filled by earlier ones, so a subclass overriding one must keep that order in mind. Table
 * and column names are wrapped in square brackets, parameters are named "@" plus the property
 * name, and new keys come from the database, a new Guid or a tan from the connection, depending on
 * the ID type.
 */
using Belrevex.Essentials;
using renralin.core.Extensions;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

namespace renralin.core.FSQL
{
    public abstract class Provider<T> where T : class, new()
    {
        /// <summary>
        /// ID strategy from the settings; it picks how Create obtains a key, which checks
        /// CheckClass runs and what extra cleanup ClearTable does.
        /// </summary>
        protected IDType _type;

        protected string _table;

        /// <summary>
        /// Name handed to GetTan when a tan is drawn; it falls back to the table name, then to the
        /// class name of T.
        /// </summary>
        protected string _tanKey;

        /// <summary>
        /// Name of the property that receives generated IDs; when empty it is not added to the
        /// primary key list.
        /// </summary>
        protected string _idKeyField;

        private ProviderConstructor _keys;

        /// <summary>
        /// Columns of the WHERE part in Exists, ReadSingle(keys), Update and Delete; the key field
        /// comes first when set, then the additional keys in their given order. Create with
        /// AutoIncrement skips the first entry, so that order matters.
        /// </summary>
        protected List<string> _primKeyFields = new List<string>();

        /// <summary>
        /// Mapped properties that are not primary keys; they form the SET part of Update and, with
        /// AutoIncrement, the inserted columns after any extra keys.
        /// </summary>
        protected List<string> _dataFields = new List<string>();

        private Contracts.IConnectionData _connection;

        /// <summary>
        /// Property named like _idKeyField; it stays null when the type is None.
        /// </summary>
        private PropertyInfo _keyProperty = null;
        /// <summary>
        /// Looked up only for sageTan; its short value is passed to GetTan next to the tan name.
        /// </summary>
        private PropertyInfo _mandantProperty = null;

        /// <summary>
        /// List of Properties of the Type
        /// Generated from Keys
        /// </summary>
        private List<PropertyInfo> _properties;

        /// <summary>
        /// Throws ArgumentException from CheckClass when the settings name key fields that T does
        /// not expose as read-write properties.
        /// </summary>
        public Provider(
            ProviderConstructor keys,
            Contracts.IConnectionData connection)
        {
            _connection = connection;
            Initialize(keys);
        }

        /// <summary>
        /// SetProperties needs the key list so keys survive a property whitelist, SetKeyProperty
        /// and SetMandantProperty search the finished property list, and SetDataFields needs both
        /// lists, so these calls cannot be reordered.
        /// </summary>
        private void Initialize(ProviderConstructor keys)
        {
            _keys = keys;
            SetType();
            SetTable();
            SetTanKey();
            SetKeyField();
            SetMainPrimaryField();
            SetAdditionalPrimaryFields();
            SetProperties();
            SetKeyProperty();
            SetMandantProperty();
            SetDataFields();

            //Catch sql injection
            CheckClass();
        }

        protected virtual void SetType()
        {
            _type = _keys.Type;
        }
        protected virtual void SetTable()
        {
            // With no TableName set, a class named Customer maps to table "Customer".
            _table = string.IsNullOrWhiteSpace(_keys.TableName) ? typeof(T).Name : _keys.TableName;
        }
        protected virtual void SetTanKey()
        {
            _tanKey = _keys.TanTableName;
            if (string.IsNullOrWhiteSpace(_tanKey))
                _tanKey = _keys.TableName;

            if (string.IsNullOrWhiteSpace(_tanKey))
                _tanKey = typeof(T).Name;
        }
        protected virtual void SetKeyField()
        {
            _idKeyField = _keys.KeyField;
        }
        protected virtual void SetMainPrimaryField()
        {
            // When the key field is empty, a type other than None still fails in CheckClass,
            // because no property name matches and _keyProperty stays null.
            if (!string.IsNullOrWhiteSpace(_idKeyField))
                _primKeyFields.Add(_idKeyField);
        }
        protected virtual void SetAdditionalPrimaryFields()
        {
            // A null list is ignored; a key listed twice makes the count check in CheckClass fail,
            // since the property is only found once.
            _keys.AdditonalKeys?.ForEach(c => _primKeyFields.Add(c));
        }

        protected virtual void SetProperties()
        {
            // With a whitelist, key properties are kept even if unlisted; for example
            // ValidProperties {"Name"} with key "Id" maps Id and Name. Properties lacking a getter
            // or setter are never mapped.
            if (_keys.ValidProperties != null && _keys.ValidProperties.Any())
            {
                _properties = typeof(T).GetProperties().Where(p =>
                        p.CanRead && p.CanWrite && (
                        _keys.ValidProperties.Contains(p.Name) ||
                        (_primKeyFields != null && _primKeyFields.Contains(p.Name)))).ToList();
            }
            else
                _properties = typeof(T).GetProperties().Where(p =>
                            p.CanRead && p.CanWrite).ToList();
        }

        protected virtual void SetKeyProperty()
        {
            // The match is on the exact, case-sensitive property name.
            if (_type != IDType.None)
                _keyProperty = _properties.FirstOrDefault(p =>
                                p.Name == _idKeyField);
        }
        protected virtual void SetMandantProperty()
        {
            if (_type == IDType.sageTan)
                _mandantProperty = _properties.FirstOrDefault(p =>
                                p.Name == "Mandant");
        }
        protected virtual void SetDataFields()
        {
            _dataFields = _properties.Where(p =>
                            !_primKeyFields.Contains(p.Name)).Select(p => p.Name).ToList();
        }

        protected virtual void CheckClass()
        {
            // Each configured key must have one mapped property; for keys Id and Nr on a class
            // with only Id, one is found against two expected and the constructor throws.
            List<string> foundKeyFields = _properties.Where(p =>
                                _primKeyFields.Contains(p.Name)).Select(p => p.Name).ToList();

            if (foundKeyFields.Count != _primKeyFields.Count)
            {
                throw new ArgumentException("Primary Property missing");
            }

            if (_type != IDType.None && _keyProperty == null)
                throw new ArgumentException("Primary Key Property missing");

            if (_type == IDType.sageTan && _mandantProperty == null)
                throw new ArgumentException("Mandant Property missing");
        }

        public bool Exists(T entry)
        {
            // Without an ID strategy there is nothing to compare, so false is returned without a
            // query.
            if (_type == IDType.None) return false;

            // One equality per key, joined by AND; null key values are sent as DBNull.
            var sql = new SQLCombiner("SELECT TOP 1 1 FROM [" + _table + "] WHERE ");
            sql.Append(string.Join(" AND ", _primKeyFields.Select(field => GetClause(field))));
            foreach (var field in _primKeyFields)
                sql.AppendParamter("@" + field, GetValueFromPropertieName(field, entry));

            // True only when the scalar is 1; no row yields null, which gives false.
            return _connection.ExcecuteScalar<int?>(sql.Command, sql.Parameter) == 1;
        }

        public T Create(params (string key, object value)[] parameter)
            => Create(parameter.ToDictionary(k => k.key, v => v.value));
        public T Create(params KeyValuePair<string, object>[] parameter)
            => Create(parameter.ToDictionary(k => k.Key, v => v.Value));

        /// <summary>
        /// Only dictionary entries whose key matches a mapped property name are copied; other
        /// entries are ignored, and a value of the wrong type makes SetValue throw before anything
        /// is inserted.
        /// </summary>
        public T Create(Dictionary<string, object> parameter)
        {
            var data = new T();
            foreach (var p in _properties)
            {
                if (parameter.ContainsKey(p.Name))
                {
                    p.SetValue(data, parameter[p.Name]);
                }
            }

            return Create(data);
        }

        public T Create(T entry)
        {
            SQLCombiner cmd = new SQLCombiner("INSERT INTO " + SetInBracets(_table) + "(");

            // With AutoIncrement the first key column is left out of the insert and returned
            // through OUTPUT; for keys [Id] and data [Name, City] the columns are [Name], [City]
            // with values @Name,@City.
            if (_type == IDType.AutoIncrement)
            {
                var fields = new List<string>();
                if (_primKeyFields.Count > 1)
                {
                    foreach (var key in _primKeyFields.Skip(1))
                        fields.Add(key);
                }
                foreach (var key in _dataFields)
                    fields.Add(key);

                cmd.Append(string.Join(", ", SetInBracets(fields)) + ")");
                cmd.Append("OUTPUT inserted." + _idKeyField);
                cmd.Append("VALUES (" + string.Join(",", fields.Select(f => "@" + f)) + ")");
            }
            else
            {
                // Other types insert every mapped property, keys included, so the key must be
                // filled before the parameters are built.
                cmd.Append(string.Join(", ", GetAllFields()) + ")");
                cmd.Append("VALUES (" + string.Join(",", GetAllProperties()) + ")");
            }

            int result;
            if (_type == IDType.AutoIncrement)
            {
                // Parameters cover all mapped properties, including the omitted key; the returned
                // scalar is read as int and written to the key property.
                cmd.AppendParamter(GetAllParameter(entry));
                result = _connection.ExcecuteScalar<int>(cmd.Command, cmd.Parameter);
                _keyProperty.SetValue(entry, result);
            }
            else
            {
                // The ID is generated before the parameter values are read, so the new key is part
                // of the insert.
                SetNewID(entry);
                cmd.AppendParamter(GetAllParameter(entry));
                result = _connection.ExecuteSQL(cmd.Command, cmd.Parameter);
            }

            // The same instance is returned, now carrying its key.
            return entry;
        }

        protected virtual void SetNewID(T entry)
        {
            if (_type == IDType.None)
                return;

            // An entry that already holds an ID keeps it, so callers can insert with their own
            // keys.
            if (HasId(entry))
                return;

            // Type values other than the three listed leave the key unchanged.
            switch (_type)
            {
                case IDType.Uniqueidentifier:
                    SetNewIDGuid(entry);
                    break;
                case IDType.abxTan:
                    SetNewIDabxTan(entry);
                    break;
                case IDType.sageTan:
                    SetNewIDsageTan(entry);
                    break;
            }
        }

        protected virtual bool HasId(T entry)
        {
            // Null or DBNull counts as no ID; otherwise the value is compared with the property
            // default by string form, so int 0 against default 0 gives false and 5 gives true. A
            // default of null or DBNull also counts as no ID.
            var id = _keyProperty.GetValue(entry);

            if (id == null)
                return false;

            if (id.Equals(DBNull.Value))
                return false;

            var idDefault = GetDefaultValueForProperty(_keyProperty);

            if (idDefault == null)
                return false;

            if (idDefault.Equals(DBNull.Value))
                return false;

            return id.ToString() != idDefault.ToString();
        }

        protected virtual void SetNewIDGuid(T entry)
        {
            var id = Guid.NewGuid();
            _keyProperty.SetValue(entry, id);
        }

        protected virtual void SetNewIDabxTan(T entry)
        {
            var tan = _connection.GetTan(_tanKey);
            _keyProperty.SetValue(entry, tan);
        }

        protected virtual void SetNewIDsageTan(T entry)
        {
            // The unboxing cast needs Mandant to hold a short; any other boxed type throws
            // InvalidCastException.
            var mandant = (short)_mandantProperty.GetValue(entry);
            var tan = _connection.GetTan(_tanKey, mandant);
            _keyProperty.SetValue(entry, tan);
        }

        public T ReadSingle(params object[] keys)
        {
            var sql = new SQLCombiner();
            // Keys are matched to _primKeyFields by position; for keys Id and Nr, ReadSingle(5, 2)
            // filters Id = 5 AND Nr = 2. When keys is null or the counts differ, no WHERE part is
            // added.
            if (keys != null && keys.Count() == _primKeyFields.Count())
            {
                for (int f = 0; f < keys.Length; f++)
                {
                    var value = keys[f];
                    var field = _primKeyFields[f];

                    sql.Append((f == 0 ? " WHERE " : " AND ") + SetInBracets(field) + " = @" + field, field, value);
                }
            }

            return ReadSingle(sql.Command, sql.Parameter);
        }

        public T ReadSingle(string clause)
            => ReadSingle(clause, null);

        /// <summary>
        /// The select of every read; subclasses can override this method to change it.
        /// </summary>
        public virtual SQLCombiner CreateSelectClause()
        {
            SQLCombiner sql = new SQLCombiner("SELECT ");
            // Every mapped property is selected, in the order reflection returned them.
            sql.Append(string.Join(", ", GetAllFields()));
            sql.Append("FROM [" + _table + "]");
            return sql;
        }

        public T ReadSingle(string clause, Dictionary<string, object> parameter)
        {
            var sql = CreateSelectClause();
            if (!string.IsNullOrWhiteSpace(clause))
            {
                // A clause already starting with "where" in any case, after trimming, is used as
                // given; "Name = @n" becomes "WHERE Name = @n".
                if (clause.ToLower().Trim().StartsWith("where"))
                    sql.Append(clause, parameter);
                else
                    sql.Append("WHERE " + clause, parameter);
            }

            var lst = _connection.GetList<T>(sql.Command, sql.Parameter);

            // Null or an empty list both give null; otherwise the first row returned.
            if (lst != null)
                return lst.FirstOrDefault();
            else
                return null;
        }

        public List<T> Read(string clause)
            => Read(clause, new Dictionary<string, object>());

        public List<T> Read(
            params (string key, object value)[] parameter)
            => Read(parameter.ToDictionary(k => k.key, v => v.value));

        public List<T> Read(
            params KeyValuePair<string, object>[] parameter)
            => Read(parameter.ToDictionary(k => k.Key, v => v.Value));

        public List<T> Read(Dictionary<string, object> parameter)
        {
            var sql = new SQLCombiner();

            // Dictionary keys serve as column names and parameter names, so they are given without
            // "@"; {"City": x} filters [City] = @City. An empty or null dictionary reads all rows.
            if (parameter != null && parameter.Count > 0)
            {
                sql.Append("WHERE " +
                    string.Join(" AND ", GetClauseList(parameter.Keys)),
                    parameter);
            }

            return Read(sql.Command, sql.Parameter);
        }

        public List<T> Read(string clause,
            (string key, object value)[] parameter)
            => Read(clause, parameter.ToDictionary(k => k.key, v => v.value));

        public List<T> Read(string clause,
            KeyValuePair<string, object>[] parameter)
            => Read(clause, parameter.ToDictionary(k => k.Key, v => v.Value));

        public List<T> Read(string clause, Dictionary<string, object> parameter)
        {
            var sql = CreateSelectClause();
            if (!string.IsNullOrWhiteSpace(clause))
            {
                if (clause.ToLower().Trim().StartsWith("where"))
                    sql.Append(clause, parameter);
                else
                    sql.Append("WHERE " + clause, parameter);
            }

            return _connection.GetList<T>(sql.Command, sql.Parameter);
        }

        public int Update(List<T> entries)
            => entries.Sum(c => Update(c));
        public int Update(T entry)
        {
            var sql = new SQLCombiner("UPDATE " + SetInBracets(_table));
            if (_primKeyFields != null && _primKeyFields.Any())
            {
                // Only non-key fields are written; the key columns identify the row in the WHERE
                // part.
                sql.Append("SET " + string.Join(", ", GetClauseList(_dataFields)));
                foreach (var field in _dataFields)
                {
                    // First cannot fail here, because every data field was taken from _properties.
                    var prop = _properties.First(p => p.Name == field);
                    sql.AppendParamter(field, prop.GetValue(entry));
                }

                sql.Append("WHERE " + string.Join(" AND ", GetClauseList(_primKeyFields)));
                foreach (var key in _primKeyFields)
                {
                    var prop = _properties.First(p => p.Name == key);
                    sql.AppendParamter(key, prop.GetValue(entry));
                }
            }
            else
            {
                throw new ArgumentException("Primary Property missing");
            }


            return _connection.ExecuteSQL(sql.Command, sql.Parameter);
        }

        public int Delete(T entry)
        {
            // A null entry returns -1 without touching the database.
            if (entry == null)
                return -1;

            var sql = new SQLCombiner();

            if (_primKeyFields != null && _primKeyFields.Any())
            {
                // With an ID strategy, an entry whose key is null, DBNull or the property default
                // returns 1 without running a statement.
                if (!string.IsNullOrWhiteSpace(_idKeyField) && _type != IDType.None)
                {
                    var prop = _properties.First(p => p.Name == _idKeyField);
                    var value = prop.GetValue(entry);

                    // Unlike HasId, the key is compared with the default by Equals on the values
                    // themselves.
                    if ((value == null || value.Equals(DBNull.Value)) || value.Equals(GetDefaultValueForProperty(prop)))
                        return 1;
                }

                sql.Append("WHERE " + string.Join(" AND ", GetClauseList(_primKeyFields)));
                foreach (var key in _primKeyFields)
                {
                    var prop = _properties.First(p => p.Name == key);
                    sql.AppendParamter(key, prop.GetValue(entry));
                }
            }
            else
            {
                throw new ArgumentException("Primary Property missing");
            }

            return Delete(sql.Command, sql.Parameter);
        }

        public int Delete(string clause)
            => Delete(clause, new Dictionary<string, object>());

        public int Delete(params (string key, object value)[] parameter)
            => Delete(parameter.ToDictionary(k => k.key, v => v.value));

        public int Delete(params KeyValuePair<string, object>[] parameter)
            => Delete(parameter.ToDictionary(k => k.Key, v => v.Value));

        public int Delete(Dictionary<string, object> parameter)
        {
            var sql = new SQLCombiner();

            // An empty or null dictionary produces no WHERE part, so every row of the table is
            // deleted.
            if (parameter != null && parameter.Count > 0)
            {
                sql.Append("WHERE " +
                    string.Join(" AND ", GetClauseList(parameter.Keys)),
                    parameter);
            }

            return Delete(sql.Command, sql.Parameter);
        }

        public int Delete(string clause, params (string key, object value)[] parameter)
            => Delete(clause, parameter.ToDictionary(k => k.key, v => v.value));

        public int Delete(string clause, params KeyValuePair<string, object>[] parameter)
            => Delete(clause, parameter.ToDictionary(k => k.Key, v => v.Value));

        public int Delete(string clause, Dictionary<string, object> parameter)
        {
            var sql = new SQLCombiner("DELETE FROM " + SetInBracets(_table));
            // An empty clause leaves the DELETE without a filter, removing all rows; otherwise the
            // clause is prefixed with WHERE as in Read.
            if (!string.IsNullOrWhiteSpace(clause))
            {
                if (clause.ToLower().Trim().StartsWith("where"))
                    sql.Append(clause, parameter);
                else
                    sql.Append("WHERE " + clause, parameter);
            }

            return _connection.ExecuteSQL(sql.Command, sql.Parameter);
        }

        public virtual bool CheckTableExists()
        {
            return _connection.TableExists(_table);
        }

        public virtual void ClearTable()
        {
            // After emptying the table, AutoIncrement reseeds the identity to 0, and the tan types
            // remove the counter row stored under the table name, so the next generated key starts
            // again.
            _connection.ExecuteSQL("TRUNCATE TABLE [" + _table + "]");

            if (_type == IDType.AutoIncrement)
                _connection.ExecuteSQL(
                    "DBCC CHECKIDENT ('" + _table + "', RESEED, 0)");
            else if (_type == IDType.abxTan)
                _connection.ExecuteSQL(
                    "DELETE FROM [SYS_Tan] WHERE [Tabelle] = @table",
                            new Dictionary<string, object> { { "@table", _table } });
            else if (_type == IDType.sageTan)
                _connection.ExecuteSQL(
                    "DELETE FROM [KHKTan] WHERE [Tabelle] = @table",
                            new Dictionary<string, object> { { "@table", _table } });
        }

        #region Helpers

        private IEnumerable<string> GetClauseList(IEnumerable<string> fields)
            => fields.Select(d => GetClause(d));

        private string GetClause(string field)
            => SetInBracets(field) + " = @" + field;

        private IEnumerable<string> GetAllFields()
            => SetInBracets(_properties.Select(p => p.Name));

        private IEnumerable<string> GetAllProperties()
            => GetProperties(_properties);

        private IEnumerable<string> GetProperties(IEnumerable<PropertyInfo> props)
            => props.Select(p => "@" + p.Name);

        private IEnumerable<string> GetDataFields()
            => SetInBracets(_dataFields);

        private IEnumerable<string> SetInBracets(IEnumerable<string> data)
            => data.Select(d => SetInBracets(d));

        private Dictionary<string, object> GetAllParameter(T obj)
            => _properties.Select(
                    p => ("@" + p.Name, GetValueFromProperty(p, obj)))
                .ToDictionary(k => k.Item1, v => v.Item2);

        private object GetValueFromPropertieName(string name, T obj)
        {
            var prop = _properties.First(p => p.Name == name);
            return GetValueFromProperty(prop, obj);
        }

        private object GetValueFromProperty(PropertyInfo prop, T obj)
        {
            var value = prop.GetValue(obj);
            // Null becomes DBNull so the parameter carries a database NULL.
            return value == null ? DBNull.Value : value;
        }

        private string SetInBracets(string data) => "[" + data + "]";

        private object GetDefaultValueForProperty(PropertyInfo property)
        {
            // A DefaultValue attribute wins; otherwise value types give their zero value, such as
            // 0 or Guid.Empty, and reference types give null.
            var attr = property.GetCustomAttribute(
                typeof(System.ComponentModel.DefaultValueAttribute));
            if (attr != null)
                return (attr as System.ComponentModel.DefaultValueAttribute).Value;
            else
            {
                var type = property.PropertyType;
                return type.IsValueType
                        ? Activator.CreateInstance(type)
                        : null;
            }
        }

        #endregion
    }

}

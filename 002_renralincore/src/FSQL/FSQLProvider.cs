/*
 * Describes which table and key columns a provider works on, and adds a save operation on top of
 * the generic provider. Save picks between an update and an insert by asking Exists first.
 */
using System;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Collections.Generic;

using Belrevex.Essentials;
using renralin.core.Contracts;

namespace renralin.core.FSQL
{
    public class ProviderConstructor
    {
        public ProviderConstructor(IDType type, string table)
        {
            Type = type;
            TableName = table;
            
        }

        public ProviderConstructor(IDType type, string table, string keyfield)
        {
            Type = type;
            TableName = table;
            KeyField = keyfield;
        }

        public ProviderConstructor(IDType type, string table, string keyfield, List<string> additional)
        {
            Type = type;
            TableName = table;
            KeyField = keyfield;
            AdditonalKeys = additional;
        }

        public IDType Type { get; set; }
        public string KeyField { get; set; }
        public List<string> AdditonalKeys { get; set; }

        /// <summary>
        /// None of the constructors set ValidProperties or TanTableName, so both stay null unless a
        /// caller assigns them afterwards.
        /// </summary>
        public List<string> ValidProperties { get; set; }
        public string TableName { get; set; }
        public string TanTableName { get; set; }
    }

    public class ProviderImplementer<T> : Provider<T> where T : class, new()
    {
        public ProviderImplementer(ProviderConstructor keys, IConnectionData connection) : base(keys, connection)
        {
        }

        /// <summary>
        /// A null entry returns null and reaches neither Exists nor the database. Otherwise the
        /// result is the same reference that was passed in, after Update or Create has run on it.
        /// </summary>
        public T Save(T entry)
        {
            if (entry == null)
                return default(T);

            if (Exists(entry))
                Update(entry);
            else
                Create(entry);
            return entry;
        }
    }
}

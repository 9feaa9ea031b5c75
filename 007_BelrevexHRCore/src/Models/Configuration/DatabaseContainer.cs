/*
 * Describes one database entry for Newtonsoft.Json. Each JsonProperty attribute fixes the JSON key
 * to the property's current name, so renaming a C# property leaves the serialized names unchanged.
 */
using Newtonsoft.Json;
namespace Belrevex.HR.Core.Models.Configuration
{
    public class DatabaseContainer
    {
        private string key;
        [JsonProperty("Key")]
        public string Key { get => key; set => key = value; }


        private string name;
        [JsonProperty("Name")]
        public string Name { get => name; set => name = value; }
       
        private string database;
        [JsonProperty("Database")]
        public string Database { get => database; set => database = value; }



        private bool isPKP;
        [JsonProperty("IsPKP")]        
        public bool IsPKP { get => isPKP; set => isPKP = value; }

    }
}

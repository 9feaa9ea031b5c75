/*
 * Holds one HR API connection: server address, login, database and mandant identifiers, flags that
 * choose which employee and applicant name fields to include, and a filter text. The password is
 * kept only in encrypted form in Password; PasswordResolved decrypts it on read and encrypts on
 * write, and PasswordChar and the credential constructors build on that property. AllowAdd looks
 * up a flag by name through reflection, and Copy clones through reflection with a fresh Id. Equals
 * and GetHashCode compare field values and leave Id out.
 */
using Belrevex.Essentials.crypto;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

namespace Belrevex.HR.Core.Models
{
    public class HRApisettings
    {
        private Guid id;
        public Guid Id { get => id; set => id = value; }

        /// <summary>
        /// Every constructor assigns a new Guid, so each instance gets its own Id until FromXML or
        /// a caller overwrites it.
        /// </summary>
        public HRApisettings()
        {
            Id = Guid.NewGuid();
        }

        public HRApisettings(string url)
        {
            Id = Guid.NewGuid();
            URL = url;
        }

        /// <summary>
        /// The plain-text password passes through PasswordResolved, so only its encrypted form is
        /// stored. The database argument goes into DatabaseKey, not Database.
        /// </summary>
        public HRApisettings(string url, string user, string password, string database)
        {
            Id = Guid.NewGuid();
            URL = url;
            User = user;
            PasswordResolved = password;
            DatabaseKey = database;
        }

        public HRApisettings(string url, string user, string password, string database, short mandator)
        {
            Id = Guid.NewGuid();
            URL = url;
            User = user;
            PasswordResolved = password;
            DatabaseKey = database;
            MandantId = mandator;
        }

        private bool active;
        public bool Active { get => active; set => active = value; }

        private int index;
        public int Index { get => index; set => index = value; }

        private string url;
        public string URL { get => url; set => url = value; }

        private string databasekey;
        public string DatabaseKey { get => databasekey; set => databasekey = value; }

        private string database;
        public string Database { get => database; set => database = value; }

        private string user;
        public string User { get => user; set => user = value; }

        private string password;
        public string Password { get => password; set => password = value; }

        /// <summary>
        /// Each read decrypts Password again, and each write replaces it with newly encrypted text;
        /// no plain text is cached.
        /// </summary>
        public string PasswordResolved
        {
            get => Password.DecryptString();
            set => Password = value.EncryptString();
        }

        /// <summary>
        /// Masks the decrypted password with one asterisk per character, so "abc" gives "***". An
        /// empty or whitespace-only password gives an empty string. Each access decrypts again.
        /// </summary>
        public string PasswordChar
        {
            get
            {
                if (string.IsNullOrWhiteSpace(PasswordResolved)) { return string.Empty; }
                if (PasswordResolved.Length == 0) { return string.Empty; }
                return new string('*', PasswordResolved.Length);
            }
        }

        private short mandantId;
        public short MandantId { get => mandantId; set => mandantId = value; }

        private string mandant;
        public string Mandant { get => mandant; set => mandant = value; }

        private string designation;
        public string Designation { get => designation; set => designation = value; }

        private bool addVorsatzworte;
        public bool AddVorsatzworte { get => addVorsatzworte; set => addVorsatzworte = value; }

        /// <summary>
        /// AddVorname, AddNachname, AddFullname and the three applicant flags default to true, so a
        /// new instance includes employees and applicants until those flags are cleared.
        /// </summary>
        private bool addVorname = true;
        public bool AddVorname { get => addVorname; set => addVorname = value; }

        private bool addNamenszusatz;
        public bool AddNamenszusatz { get => addNamenszusatz; set => addNamenszusatz = value; }

        private bool addNachname = true;
        public bool AddNachname { get => addNachname; set => addNachname = value; }

        private bool addFullname = true;
        public bool AddFullname { get => addFullname; set => addFullname = value; }

        /// <summary>
        /// True when at least one employee name flag is set, which is the case with the defaults.
        /// </summary>
        public bool WithEmployees => AddVorsatzworte || AddVorname || AddNamenszusatz || AddNachname || AddFullname;

        private bool addAVorname = true;
        public bool AddAVorname { get => addAVorname; set => addAVorname = value; }

        private bool addANachname = true;
        public bool AddANachname { get => addANachname; set => addANachname = value; }

        private bool addAFullname = true;
        public bool AddAFullname { get => addAFullname; set => addAFullname = value; }

        private string aFilter = string.Empty;
        public string AFilter { get => aFilter; set => aFilter = value; }

        /// <summary>
        /// True when at least one applicant name flag is set; WithAny combines both groups.
        /// </summary>
        public bool WithApplicants => AddAVorname || AddANachname || AddAFullname;
        public bool WithAny => WithEmployees || WithApplicants;

        /// <summary>
        /// Builds the property name by prefixing Add to the key, so "Vorname" reads AddVorname. The
        /// lookup is case-sensitive. An unknown key, or a property that is not a bool, returns
        /// false.
        /// </summary>
        public bool AllowAdd(string key)
        {
            var property = GetType().GetProperty("Add" + key);
            if (property == null) { return false; }
            else
            {
                return (property.GetValue(this) as bool?).GetValueOrDefault();
            }
        }

        /// <summary>
        /// Copies every public property that can be both read and written, Id included, and then
        /// replaces Id so the copy has its own identity.
        /// </summary>
        public HRApisettings Copy()
        {
            var result = new HRApisettings();

            typeof(HRApisettings).GetProperties().Where(q => q.CanWrite && q.CanRead).ToList().ForEach(p => p.SetValue(result, p.GetValue(this)));
            result.Id = Guid.NewGuid();
            return result;
        }

        /// <summary>
        /// Id is not compared, so settings with different Ids but the same values count as equal.
        /// </summary>
        public override bool Equals(object obj)
        {
            return obj is HRApisettings w
                   && Active == w.Active
                   && Index == w.Index
                   && URL == w.URL
                   && DatabaseKey == w.DatabaseKey
                   && Database == w.Database
                   && User == w.User
                   && Password == w.Password
                   && PasswordResolved == w.PasswordResolved
                   && PasswordChar == w.PasswordChar
                   && MandantId == w.MandantId
                   && Mandant == w.Mandant
                   && Designation == w.Designation
                   && AddVorsatzworte == w.AddVorsatzworte
                   && AddVorname == w.AddVorname
                   && AddNachname == w.AddNachname
                   && AddNamenszusatz == w.AddNamenszusatz
                   && AddFullname == w.AddFullname;
        }
        /// <summary>
        /// Combines exactly the members Equals compares, so equal objects produce equal hash codes.
        /// Each step multiplies the running value and adds the next member's hash.
        /// </summary>
        public override int GetHashCode()
        {
            var hashCode = -2146652522;
            hashCode = hashCode * -1521134295 + Active.GetHashCode();
            hashCode = hashCode * -1521134295 + Index.GetHashCode();
            hashCode = hashCode * -1521134295 + EqualityComparer<string>.Default.GetHashCode(URL);
            hashCode = hashCode * -1521134295 + EqualityComparer<string>.Default.GetHashCode(DatabaseKey);
            hashCode = hashCode * -1521134295 + EqualityComparer<string>.Default.GetHashCode(Database);
            hashCode = hashCode * -1521134295 + EqualityComparer<string>.Default.GetHashCode(User);
            hashCode = hashCode * -1521134295 + EqualityComparer<string>.Default.GetHashCode(Password);
            hashCode = hashCode * -1521134295 + EqualityComparer<string>.Default.GetHashCode(PasswordResolved);
            hashCode = hashCode * -1521134295 + EqualityComparer<string>.Default.GetHashCode(PasswordChar);
            hashCode = hashCode * -1521134295 + MandantId.GetHashCode();
            hashCode = hashCode * -1521134295 + EqualityComparer<string>.Default.GetHashCode(Mandant);
            hashCode = hashCode * -1521134295 + EqualityComparer<string>.Default.GetHashCode(Designation);
            hashCode = hashCode * -1521134295 + AddVorsatzworte.GetHashCode();
            hashCode = hashCode * -1521134295 + AddVorname.GetHashCode();
            hashCode = hashCode * -1521134295 + AddNamenszusatz.GetHashCode();
            hashCode = hashCode * -1521134295 + AddNachname.GetHashCode();
            hashCode = hashCode * -1521134295 + AddFullname.GetHashCode();
            return hashCode;
        }

        /// <summary>
        /// With an absolute URL the text starts with host and port. For an https URL on port 8443
        /// for host h, with database D, mandant M and id 3, the result is "h:8443:D M (3) ". When
        /// no port is given, the scheme's default appears, such as 443 for https. Otherwise only
        /// database, mandant and id are shown. Both forms end with a space.
        /// </summary>
        public override string ToString()
        {
            if (Uri.TryCreate(URL, UriKind.Absolute, out var res))
            {

                return string.Format("{0}:{1}:{2} {3} ({4}) ", res.Host, res.Port, Database, Mandant, MandantId);
            }
            return string.Format("{0} {1} ({2}) ", Database, Mandant, MandantId);
        }
    }
}

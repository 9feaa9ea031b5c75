/*
 * Holds a user's identity and role flags, which cannot be changed from outside once the object is
 * constructed. The internal constructor copies them from a clsUser record. The public name/admin
 * constructor fixes Id at 0, and equality rests on Id alone.
 */
using renralin.core.Contracts;
using renralin.framework.users;

namespace renralin.core.Models
{
    public class UserData : IUserData, IReplaceableObject
    {
        public UserData()
        {
            
        }

        public UserData(string name, bool admin)
        {
            Id = 0;
            FullName = name;
            Admin = admin;
        }

        internal UserData(clsUser data)
        {
            Id = data.UserID;
            Login = data.LoginName;
            FullName = data.FullName;
            Admin = data.IstSuperUser;
            Chef = data.IstChef;
            Assistant = data.IstVerwalter;
        }

        public int Id { get; private set; }
        public string Login { get; private set; }
        public string FullName { get; private set; }
        public bool Admin { get; private set; }
        public bool Chef { get; private set; }
        public bool Assistant { get;  private set; }


        public override string ToString() => FullName;

        

        /// <summary>
        /// Only Id is compared, so any two instances built with the public name/admin constructor
        /// are equal.
        /// </summary>
        public override bool Equals(object obj)
        {
            var data = obj as UserData;
            return data != null &&
                   Id == data.Id;
        }

        /// <summary>
        /// Derived from Id alone, matching Equals.
        /// </summary>
        public override int GetHashCode()
        {
            return 2108858624 + Id.GetHashCode();
        }
    }
}

/*
 * Read-only user data: three role flags, full name, numeric id and login.
 */
using renralin.core.Shared;

namespace renralin.core.Contracts
{
    public interface IUserData : IReplaceableObject
    {
        bool Admin { get; }

        bool Assistant { get; }

        bool Chef { get; }

        string FullName { get; }

        int Id { get; }

        string Login { get; }
    }
}

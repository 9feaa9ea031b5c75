/*
 * Single access point handed to controls: current user, three connection settings, the application
 * and wait providers, and ReplaceInstance overloads that accept any IReplaceableObject, one also
 * naming a property.
 */
using renralin.core.Models;
using renralin.core.Shared;

namespace renralin.core.Contracts
{
    public interface IFramework
    {
        IUserData User { get; }

        IConnectionData ApplicationConnection { get; }
        IConnectionData Sage100Connection { get; }
        IConnectionData SageGlobalConnection { get; }

        IApplicationProvider ApplicationProvider { get; }
        IWaitProvider WaitProvider { get; }

        bool ReplaceInstance<T>(T instance) where T : IReplaceableObject;

        bool ReplaceInstance<T>(T instance, string property) where T : IReplaceableObject;
    }
}

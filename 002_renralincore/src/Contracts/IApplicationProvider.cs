/*
 * Sends commands, views and messages to plugins addressed by name, optionally with a typed
 * parameter; the generic PluginMessage overloads return a typed result, and one also names a
 * sender. IsValidPlugin tests a name.
 */
using renralin.core.Shared;

namespace renralin.core.Contracts
{
    public interface IApplicationProvider : IReplaceableObject
    {
        void ExecuteCommand(string name, string command);
        void ExecuteCommand<T>(string name, string command, T parameter);

        void ExecuteView(string name, string view);
        void ExecuteView<T>(string name, string view, T parameter);

        bool IsValidPlugin(string name);

        void PluginMessage(string name, string message);
        Q PluginMessage<T, Q>(string name, string message, T parameter);
        Q PluginMessage<T, Q>(string name, string sender, string message, T parameter);
    }
}

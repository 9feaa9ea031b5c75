/*
 * Lets a control change a button's text or enabled state by id, and the host's title, text and
 * caption.
 */
using System;

namespace renralin.core.Contracts
{
    public interface IAbxHost : IAbxWaiterHost
    {
        void ChangeButtonText(Guid id, string text);

        void ChangeButtonEnabled(Guid id, bool enabled);

        void ChangeTitle(string text);
        void ChangeText(string text);
        void ChangeCaption(string text);
    }
}

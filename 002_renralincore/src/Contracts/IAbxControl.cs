/*
 * Lifecycle contract for a hosted control: Initialize hands it host, framework, wrapper and form
 * data; Closing takes cancel by reference.
 */
using renralin.core.Models;

namespace renralin.core.Contracts
{
    public interface IAbxControl
    {
        void Initialize(IAbxHost view, IFramework framework, abxControlWrapper parent, FormTag data);

        void Shown();

        void Closing(ref bool cancel);
    }
}

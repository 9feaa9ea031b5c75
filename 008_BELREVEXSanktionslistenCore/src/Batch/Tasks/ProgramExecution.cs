/*
 * Fills each static field of a type, found by metadata token, with a delegate to a method resolved
 * from that field's token, using the manifest module captured once in the static constructor.
 */
namespace Belrevex.Sanktionslisten.Core.Batch.Tasks
{
    using System;

    internal sealed class ProgramExecution
    {
        static internal System.Reflection.Module module;

        static ProgramExecution()
        {
            module = typeof(ProgramExecution).Assembly.ManifestModule;
        }

        internal delegate void ObjectCallback(object o);

        static internal void InitializeDelegates(int typemdt)
        {
            Type type = module.ResolveType(0x02000000 + typemdt);
            var fields = type.GetFields();
            foreach (var f in fields)
            {
                // The target method token is the field's token plus 0x06000000, and the resolved
                // type also serves as the delegate type.
                var m = (System.Reflection.MethodInfo)module.ResolveMethod(f.MetadataToken + 0x06000000);
                var d = Delegate.CreateDelegate(type, m);

                f.SetValue(null, d);
            }
        }
    }
}

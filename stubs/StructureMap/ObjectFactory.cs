// Stand-in for StructureMap's static ObjectFactory, which the served StructureMap 4.7.1 no longer
// has: one process-wide Container of the served package that does the work.
using System;
using System.Collections.Generic;

namespace StructureMap
{
    public static class ObjectFactory
    {
        private static readonly Container container = new Container();

        public static void Configure(Action<ConfigurationExpression> configure) => container.Configure(configure);

        public static IEnumerable<T> GetAllInstances<T>() => container.GetAllInstances<T>();
    }
}

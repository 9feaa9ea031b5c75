// Namespaces that files import and that hold no types of their own.
namespace Belrevex.HR.Core.Helpers { }

// The namespace that Models/Shared/IDTextItem.cs imports; it holds no type that any file uses.
namespace Belrevex.HR.Core.TenantList
{
}

// Namespaces that files import and that hold no types of their own.
namespace BELREVEX.Sanktionslisten.Core.Harmonization { }
namespace BELREVEX.Sanktionslisten.Core.Shared.Math { }
namespace BELREVEX.Sanktionslisten.Core.Main.Inquiry.Listing { }
namespace BELREVEX.Sanktionslisten.Core.Main.Inquiry.Matching { }

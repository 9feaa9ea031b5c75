using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Plugins
{
    /// <summary>
    /// Settings of a batch scope, kept in the task file.
    /// </summary>
    public interface IBatchInquiryScopeSettings
    {
        void FromXml(XElement xml);

        XElement ToXml();
    }
}

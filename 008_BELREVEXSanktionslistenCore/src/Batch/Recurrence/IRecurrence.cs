using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Batch.Recurrence
{
    /// <summary>
    /// The schedule of a task.
    /// </summary>
    public interface IRecurrence
    {
        RecurrenceType Type { get; }

        string Description { get; }

        void ReadXml(XElement xml);

        XElement ToXml();
    }
}

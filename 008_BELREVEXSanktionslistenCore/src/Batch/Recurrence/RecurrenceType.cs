namespace BELREVEX.Sanktionslisten.Core.Batch.Recurrence
{
    /// <summary>
    /// Kind of schedule; written as its number into the task file.
    /// </summary>
    public enum RecurrenceType
    {
        Once,
        Daily,
        Weekly,
        Monthly
    }
}

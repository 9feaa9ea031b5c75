namespace BELREVEX.Sanktionslisten.Core.Main.Inquiry
{
    /// <summary>
    /// How an inquiry session was started, stored as its number.
    /// </summary>
    public enum InquiryStartType
    {
        Manual = 0,
        Batch = 1
    }
}

/*
 * Carries an error report as strings: message, exception type name and stack trace.
 */
namespace Belrevex.HR.Core.Models
{
    public class HRApiRoot
    {
        public string Message { get; set; }
        public string ExceptionType { get; set; }
        public string StackTrace { get; set; }
    }
}

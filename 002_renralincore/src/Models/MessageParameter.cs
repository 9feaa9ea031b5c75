/*
 * Carries one host message (sender, text and payload) into plugin code. Handled is the channel
 * back to the host, and the adapter reads it after the call. GetParameter reads the payload as a
 * requested type.
 */
using System;

namespace renralin.core.Models
{
    public class MessageParameter
    {
        internal MessageParameter(string sender, string message, object param)
        {
            Sender = sender;
            Message = message;
            ParameterData = param;
        }

        public string Sender { get; private set; }
        public string Message { get; private set; }
        public object ParameterData { get; private set; }

        public T GetParameter<T>()
        {
            if (ParameterData == null)
                return default(T);

            if (ParameterData is T direct)
                return direct;

            // Only InvalidCastException is caught. A failed parse, such as the string "abc" asked
            // for as int, raises FormatException and reaches the caller. A payload of "42" asked
            // for as int converts to 42.
            try
            {
                return (T)Convert.ChangeType(ParameterData, typeof(T));
            }
            catch (InvalidCastException)
            {
                return default(T);
            }
        }

        public bool Handled { get; set; }
    }
}

/*
 * Records a failed check of one sanction list: the local time the error object was created and the
 * exception's message; the exception and its stack trace are not kept.
 */
using System;

namespace BELREVEX.Sanktionslisten.Core.Main.Inquiry.Results
{
    public class InquiryError
    {
        #region Properties

        private readonly DateTime _ErrorDate;

        public DateTime ErrorDate
        {
            get { return _ErrorDate; }
        }

        private string _Message;

        public string Message
        {
            get { return _Message; }
            internal set { _Message = value; }
        }


        #endregion

        #region Methods
        internal InquiryError(Exception ex)
        {
            _ErrorDate = DateTime.Now;
            this.Message = ex.Message;
        }
        #endregion
    }
}

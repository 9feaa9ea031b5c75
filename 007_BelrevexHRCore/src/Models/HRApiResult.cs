/*
 * Wraps the outcome of one HTTP call as an HTTP status code, a status message and optionally a
 * payload deserialized from JSON with Newtonsoft.Json. The constructors take a raw RestSharp
 * response, a JSON string, a ready payload, a bare status, or an exception, which maps to status
 * 0. IsSuccess then judges success from the status code alone, while IsEmpty and IsFilled look
 * only at Data.
 */
using System;
using RestSharp;

namespace Belrevex.HR.Core.Models
{
    /// <summary>
    /// Basisklasse für die Ergebnisse
    /// </summary>
    public class HRApiResult<T>
    {

        #region Public Props
        /// <summary>
        /// Den Nutzdaten des Requests
        /// </summary>
        public T Data { get; set; }

        /// <summary>
        /// Der HttpStatus des Requests
        /// </summary>
        public int StatusCode { get; set; }

        /// <summary>
        /// Die Beschreibung des Http-Statuscodes
        /// </summary>
        public string StatusMessage { get; set; }
        #endregion

        #region Base Methods

        /// <summary>
        /// Initializes a new instance of the <see cref="HRApiResult{T}"/> class.
        /// </summary>
        public HRApiResult() { }

        /// <summary>
        /// Leaves Data at default(T); callers that need a collection assign it afterwards.
        /// </summary>
        public HRApiResult(int status, string statusmessage)
        {
            StatusCode = status;
            StatusMessage = statusmessage;
        }

        /// <summary>
        /// Status 0 is neither 200 nor 204, so IsSuccess is false for every exception result; only
        /// the exception message is kept.
        /// </summary>
        public HRApiResult(System.Exception exception)
        {
            StatusCode = 0;
            StatusMessage = exception.Message;
        }


        /// <summary>
        /// Null or whitespace-only content yields default(T) without parsing; malformed JSON throws
        /// from the constructor rather than producing a failed result.
        /// </summary>
        public HRApiResult(string content, int status, string statusmessage)
        {
            if (string.IsNullOrWhiteSpace(content))
            { this.Data = default(T); }
            else
            {
                this.Data = Newtonsoft.Json.JsonConvert.DeserializeObject<T>(content);
            }
            this.StatusCode = status;
            this.StatusMessage = statusmessage;
        }

        public HRApiResult(T data, int status, string statusmessage)
        {
            this.Data = data;
            this.StatusCode = status;
            this.StatusMessage = statusmessage;
        }

        public HRApiResult(IRestResponse response)
        {
            // A null response maps to status 0 with a fixed message and no Data.
            if (response == null)
            {
                this.StatusCode = 0;
                this.StatusMessage = "ungültige IRestResponse";
                return;
            }

            // Only a Completed transfer has its body parsed; an HTTP error such as 404 still
            // counts as Completed, so its body is deserialized too and can throw if it is not JSON
            // for T.
            if (response.ResponseStatus == ResponseStatus.Completed)
            {
                this.StatusCode = (int)response.StatusCode;
                this.StatusMessage = response.StatusDescription;

                string content = response.Content;
                if (!string.IsNullOrWhiteSpace(content))
                {
                    this.Data = Newtonsoft.Json.JsonConvert.DeserializeObject<T>(content);
                }
            }
            else
            {
                this.StatusCode = (int)response.StatusCode;
                // For a transport failure the message falls back to the enum name, e.g. an empty
                // description with ResponseStatus.TimedOut gives "TimedOut".
                this.StatusMessage = string.IsNullOrWhiteSpace(response.StatusDescription) ? response.ResponseStatus.ToString() : response.StatusDescription;
            }
        }

        #endregion

        #region Overrides and Props

        /// <summary>
        /// Equality looks only at Data: results with status 200 and 500 but equal payloads are
        /// equal, and reference-type payloads such as lists compare by reference.
        /// </summary>
        public override bool Equals(object obj)
        {
            HRApiResult<T> result = obj as HRApiResult<T>;
            return result != null && System.Collections.Generic.EqualityComparer<T>.Default.Equals(this.Data, result.Data);
        }

        public override int GetHashCode()
        {
            // Hashes only Data, matching Equals.
            return -301143667 + System.Collections.Generic.EqualityComparer<T>.Default.GetHashCode(this.Data);
        }

        public override string ToString()
        {
            // Example output: "HttpStatus: 404 - Statusmessage: Not Found"; Data is not included.
            return $@"HttpStatus: {this.StatusCode} - Statusmessage: {this.StatusMessage}";
        }
        #region Auswertungspraggmatik

        /// <summary>
        /// Ist das Ergebnis leer
        /// </summary>
        public bool IsEmpty { get { return this.Data == null; } }

        /// <summary>
        /// Ist das Ergebnis nicht leer
        /// </summary>
        public bool IsFilled { get { return this.Data != null; } }

        /// <summary>
        /// Ist der Request erfolgreich gewesen.
        /// </summary>
        public bool IsSuccess
        {
            get
            {
                // Only 200 and 204 count as success; 201 or any other 2xx code reports failure, as
                // does 0 from an exception or a null response.
                return this.StatusCode == (int)System.Net.HttpStatusCode.OK || this.StatusCode == (int)System.Net.HttpStatusCode.NoContent;
            }
        }
        #endregion
        #endregion
    }
}

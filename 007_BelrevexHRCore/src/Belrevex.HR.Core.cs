using System;
using System.Net;
using System.Text;
using System.Collections.Generic;
using System.Linq;
using RestSharp;
using Belrevex.HR.Core.Models;
using Belrevex.HR.Core.Models.Employee;
using Belrevex.HR.Core.Models.Configuration;
using Belrevex.HR.Core.Models.Company;
using Belrevex.HR.Core.Models.Management;

namespace Belrevex.HR.Core
{
    /// <summary>
    /// Wraps one HR web API connection: holds the settings and the access-token cookie, and builds
    /// a new RestClient per call. Instances are not synchronized, so concurrent calls may
    /// re-authenticate in parallel and overwrite the cookie.
    /// </summary>
    public class HRConnector : IDisposable
    {
        #region Public Methods

        /// <summary>
        /// Initialisiert eine Verbindung zum HRApi
        /// </summary>
        /// <param name="url">Url zur HRApi</param>
        public HRConnector(string url)
        {
            this._connectionsettings = new HRApisettings(url);
        }

        /// <summary>
        /// Initialisiert eine Verbindung zum HRApi
        /// </summary>
        /// <param name="url">Url zur HRApi</param>
        /// <param name="user">Benutzer für die Anmeldung am HRApi</param>
        /// <param name="password">Kennwort für die Anmeldung am HRApi</param>
        /// <param name="database">Datenbank bei dem Zugriff</param>
        public HRConnector(string url, string user, string password, string database)
        {
            this._connectionsettings = new HRApisettings(url, user, password, database);
        }

        /// <summary>
        /// Initialisiert eine Verbindung zum HRApi
        /// </summary>
        /// <param name="url">Url zur HRApi</param>
        /// <param name="user">Benutzer für die Anmeldung am HRApi</param>
        /// <param name="password">Kennwort für die Anmeldung am HRApi</param>
        /// <param name="database">Datenbank bei dem Zugriff</param>
        /// <param name="mandator">Mandanten - Nr. bei dem Zugriff</param>
        public HRConnector(string url, string user, string password, string database, Int16 mandator)
        {
            this._connectionsettings = new HRApisettings(url, user, password, database, mandator);
        }

        /// <summary>
        /// Initialisiert eine Verbindung zum HRApi
        /// </summary>
        /// <param name="connection">Url,Nutzer, Kennwort, Datenbank</param>
        public HRConnector(HRApisettings connection)
        {
            this._connectionsettings = connection;
        }

        /// <summary>
        /// Ruft die Jobbasis-Zeit der Datenbank ab.
        /// </summary>
        /// <returns></returns>
        public HRApiResult<DateTime> GetApiTime()
        {
            // The argument of 20 seconds is overwritten right after with 200000 ms, so the
            // effective timeout here is 200 seconds.
            RestClient client = this.CreateClient(20);
            client.Timeout = 200000;
            RestRequest request = new RestRequest("/Base/GetApiTime", Method.GET);
            request.Timeout = 200000;
            try
            {
                IRestResponse response = client.Execute(request);
                if (response.StatusCode == HttpStatusCode.OK)
                {
                    string content = response.Content;
                    DateTime timestamp;
                    // The body is a JSON string, so the surrounding quotes are trimmed before
                    // parsing. TryParse uses the current culture, so the accepted formats depend
                    // on the machine locale.
                    if (!string.IsNullOrWhiteSpace(content) && DateTime.TryParse(content.Trim('\"'), out timestamp))
                    {
                        return new HRApiResult<DateTime>(timestamp, (int)response.StatusCode, response.StatusDescription);
                    }
                    else
                    {
                        // Thrown inside the try, so the caller receives it as a failed result with
                        // StatusCode 0 and this message.
                        throw new Exception("Ungültiges erwartete Datum vom Server :" + content + " Laut Dokumentation sollte das Datum in folgender Form sein: Yyyy-MM-ddTHH:mm:ss");
                    }
                }
                else
                {
                    // Non-OK answers are still routed through the response constructor, which
                    // tries to deserialize the body as a DateTime and can throw; that throw is
                    // caught below and turned into StatusCode 0.
                    return new HRApiResult<DateTime>(response);
                }
            }
            catch (Exception ex)
            { return new HRApiResult<DateTime>(ex); }
        }

        /// <summary>
        /// Ruft die Version der HRApi ab
        /// </summary>
        /// <returns></returns>
        public HRApiResult<VersionContainer> GetVersion()
        {
            // No login or database header is sent, so version and database list can be read before
            // authenticating.
            RestClient client = this.CreateClient();
            RestRequest request = new RestRequest("Base/GetVersion", Method.GET);
            return this.Request<VersionContainer>(client, request);
        }

        /// <summary>
        /// Ruft die verfügbaren Datenbanken ab
        /// </summary>
        /// <returns></returns>
        public HRApiResult<List<DatabaseContainer>> GetDatabases()
        {
            RestClient client = this.CreateClient();
            RestRequest request = new RestRequest("Base/GetDatabases", Method.GET);
            return this.Request<List<DatabaseContainer>>(client, request);
        }

        /// <summary>
        /// Ruft die Mandanten ab
        /// </summary>
        public HRApiResult<List<Company>> GetMandators()
        {
            try
            {
                // Refreshes the cookie when missing or older than 13 minutes; a failed login does
                // not stop the request, which then goes out without a cookie and fails with the
                // server's status.
                this.CheckLogin();
                RestClient client = this.CreateClient();
                RestRequest request = this.CreateRequest("Company/GetMandators", Method.GET);
                return this.Request<List<Company>>(client, request);
            }
            catch (Exception ex)
            { return new HRApiResult<List<Company>>(ex); }
        }

        /// <summary>
        /// Ruft einen spezifischen Mandanten ab
        /// </summary>
        /// <param name="mdNr">Id des spezifischen Mandanten</param>
        public HRApiResult<Company> GetMandator(short mdNr)
        {
            try
            {
                this.CheckLogin();
                RestClient client = this.CreateClient();
                RestRequest request = this.CreateRequest("Company/GetMandator", Method.GET);
                // AddParameter on a GET is sent as a query string parameter by RestSharp.
                request.AddParameter("mdNr", mdNr);
                return this.Request<Company>(client, request);
            }
            catch (Exception ex)
            { return new HRApiResult<Company>(ex); }
        }

        /// <summary>
        /// Ruft alle Mitarbeiter der Datenbank ab (type=EmployeeSearch!)
        /// </summary>
        public HRApiResult<List<EmployeeSearch>> SearchEmployees()
        {
            try
            {
                this.CheckLogin();
                RestClient client = this.CreateClient();
                RestRequest request = this.CreateRequest("Management/SearchEmployees", Method.GET);
                // The server receives the company number, but the answer is still filtered locally
                // below, so entries of other companies never reach the caller.
                request.AddQueryParameter("mdNr", this._connectionsettings.MandantId.ToString());

                HRApiResult<EmployeeSearchContainer> result = this.Request<EmployeeSearchContainer>(client, request);
                if (result.IsSuccess)
                {
                    // filtert alle Mitarbeiter, die dem eingestellten Mandanten-Nr. entsprechen aus
                    result.Data.Results = result.Data.Results.ToList().Where(c => c.MdNr == this._connectionsettings.MandantId).ToArray();
                    // If the server sent no body, Data is null and the filter line above throws;
                    // the catch returns that as StatusCode 0.
                    return new HRApiResult<List<EmployeeSearch>>(result.Data.Results?.ToList(), result.StatusCode, result.StatusMessage);
                }
                else
                {
                    return new HRApiResult<List<EmployeeSearch>>(result.StatusCode, result.StatusMessage);
                }
            }
            catch (Exception e)
            { return new HRApiResult<List<EmployeeSearch>>(e); }
        }

        /// <summary>
        /// Ruft alle Mitarbeiter der Datenbank ab (type=EmployeeListData!)
        /// </summary>
        public HRApiResult<List<EmployeeListData>> SearchEmployees2()
        {
            try
            {
                this.CheckLogin();
                RestClient client = this.CreateClient();
                RestRequest request = this.CreateRequest("StaffManager/GetEmployeeList", Method.GET);
                request.AddQueryParameter("mdNr", this._connectionsettings.MandantId.ToString());
                // Unlike SearchEmployees, this list is not filtered locally by company number.
                return this.Request<List<EmployeeListData>>(client, request);
            }
            catch (Exception e)
            { return new HRApiResult<List<EmployeeListData>>(e); }
        }

        /// <summary>
        /// Ruft die Daten eines Mitarbeiters ab
        /// </summary>
        /// <param name="id">Id des Mitarbeiters</param>
        public HRApiResult<Employee> GetEmployee(int id)
        {
            try
            { 
                this.CheckLogin();
                RestClient client = this.CreateClient();
                RestRequest request = this.CreateRequest("Management/GetEmployee", Method.GET);

                request.AddQueryParameter("mdNr", this._connectionsettings.MandantId.ToString());
                request.AddQueryParameter("id", id.ToString());
                // The date uses the local clock of this machine, so the employee data are read as
                // of today here, not as of the server's date.
                request.AddQueryParameter("fromDate", DateTime.Now.ToString("yyyy-MM-dd"));

                return this.Request<Employee>(client, request);
            }
            catch(Exception e)
            { return new HRApiResult<Employee>(e); }
        }

        /// <summary>
        /// Ruft Bewerberdaten ab
        /// </summary>
        public HRApiResult<List<Applicant>> SearApplicants()
        {
            try
            {

                this.CheckLogin();


                // Stays null until the first page arrives; its status is taken from the first page
                // only, later page failures just end the loop.
                HRApiResult<List<Applicant>> resultReturn = null;

                bool loopContinue = false;
                int offset = 0;
                // Page size. A page holding exactly 25 entries triggers the next request; a
                // shorter or empty page ends the loop. With 60 applicants the requests use offsets
                // 0, 25 and 50, returning 25, 25 and 10.
                int count = 25;

                do
                {
                    loopContinue = false;

                    RestClient client = this.CreateClient();
                    RestRequest request = this.CreateRequest("Management/SearchApplicants", Method.POST);

                    request.AddQueryParameter("offset", offset.ToString());
                    request.AddQueryParameter("count", count.ToString());
                    // The search text and paging go in the query string even though the method is
                    // POST.
                    request.AddQueryParameter("searchValue", "");

                    HRApiResult<List<Applicant>> result = this.Request<List<Applicant>>(client, request);
                    if (resultReturn == null)
                    {
                        resultReturn = new HRApiResult<List<Applicant>>(result.StatusCode, result.StatusMessage);
                        resultReturn.Data = new List<Applicant>();
                        // Only a failed first page aborts; the returned result then has an empty
                        // list instead of null.
                        if (!resultReturn.IsSuccess)
                            return resultReturn;
                    }
                   
                    
                    if (result != null && result.IsSuccess && result.Data != null
                        && result.Data != null && result.Data.Any())
                    {

                        foreach (Applicant applicant in result.Data)
                        {
                            resultReturn.Data.Add(applicant);
                        }

                        if (result.Data.Count() == count)
                        {
                            loopContinue = true;
                            offset += count;
                        }
                    }
                }
                while (loopContinue);


                if(resultReturn.IsSuccess && resultReturn.Data!=null && resultReturn.Data.Any())
                {
                    // Filtering by company happens after all pages are collected, so the server
                    // pages over applicants of every company.
                    resultReturn.Data = resultReturn.Data.Where(c => c.MdNr == this._connectionsettings.MandantId).ToList();

                    foreach(Applicant applicant in resultReturn.Data)
                    {
                        // Each applicant is stamped with the configured database key, which the
                        // server response does not set.
                        applicant.DBNr = this._connectionsettings.DatabaseKey;
                    }
                }

                return resultReturn;
            }
            catch (Exception e)
            { return new HRApiResult<List<Applicant>>(e); }
        }

        /// <summary>
        /// Logs in with user and decrypted password as multipart form data. Only 204 No Content
        /// counts as success and yields the cookie; any other status is returned without touching
        /// the stored cookie.
        /// </summary>
        public HRApiResult<string> Authorization()
        {
            RestClient client = this.CreateClient();
            RestRequest request = this.CreateRequest("IntAuth/Auth", Method.POST);
            request.AlwaysMultipartFormData = true;

            request.AddParameter("username", this._connectionsettings.User);
            request.AddParameter("password", this._connectionsettings.PasswordResolved);


            try
            {
                client.Timeout = 200000;
                request.Timeout = 200000;

                IRestResponse response = client.Execute(request);
                if (response.StatusCode == HttpStatusCode.NoContent)
                {
                    // First throws if the cookie is absent; that ends up as a failed result with
                    // StatusCode 0.
                    this.authCookie = response.Cookies.First(c => c.Name == "HR-Access-Token");
                    // Throws when the check fails, which the catch below turns into a StatusCode 0
                    // result even though login returned 204.
                    this.CheckAuthorization();
                }
                return new HRApiResult<string>((int)response.StatusCode, response.StatusDescription);
            }
            catch (Exception e)
            { return new HRApiResult<string>(e); }
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Überprüft die Gültigkeit des bereitgestellten Access-Tokens
        /// </summary>
        private void CheckLogin()
        {
            if (this.authCookie == null)
            {
                this.Authorization();
            }
            else
            {
                // Uses the cookie's receive time, not its expiry, so the token is renewed after 13
                // minutes regardless of what the server states.
                if (this.authCookie.TimeStamp < DateTime.Now.AddMinutes(-13))
                {
                    this.Authorization();
                }
            }
        }

        /// <summary>
        /// Überprüft, ob der bereitgestellte Access-Token gültig ist
        /// </summary>
        private void CheckAuthorization()
        {
            // Goes through CreateRequest, so it carries the fresh cookie and the database header.
            if (!(this.Request<String>("IntAuth/CheckAuth", Method.POST) is var AccessToken && AccessToken.IsSuccess))
            {
                throw new Exception("Succcessful authentication but RetryID invalid");
            }
        }

        /// <summary>
        /// Erzeugt ein (RestSharp.)RestClient-Objekt mit den Verbindungsparametern
        /// </summary>
        /// <param name="timeout">Timeout in Sekunden</param>
        private RestClient CreateClient(int timeout = -1)
        {
            RestClient client = new RestClient(new Uri(this._connectionsettings.URL));
            // Encoding.Default is the system ANSI code page under .NET Framework, so non-ASCII
            // text depends on the machine's settings.
            client.Encoding = Encoding.Default;
            if (timeout > 0)
            {
                // The parameter is in seconds and RestSharp expects milliseconds, e.g. 20 becomes
                // 20000.
                client.Timeout = timeout * 1000;
            }
            return client;
        }

        /// <summary>
        /// Erzeugt ein RestSharp.RestRequest-Objekt mit Access-Token-Cookie und den Headern für die HRApi
        /// </summary>
        /// <param name="resourcePath">Endpunkt relativ zu baseURL</param>
        /// <param name="method">RestSharp.Method</param>
        private RestRequest CreateRequest(string resourcePath, Method method)
        {
            RestRequest request = new RestRequest(resourcePath, method);
            if (this.authCookie != null)
            {
                request.AddCookie(this.authCookie.Name, this.authCookie.Value);
            }
            // Sent on every request built here; the API selects the database from this header.
            request.AddHeader("databasekey", this._connectionsettings.DatabaseKey);
            request.AddHeader("Accept", "*/*");
            request.AddHeader("User-Agent", "Jalneza HR Integration");
            return request;
        }

        /// <summary>
        /// Sendet eine requst auf die HRApi aus und erwartet keine parameter bzw wertet diese nicht aus.
        /// </summary>
        /// <typeparam name="T">Typ T Siehe doku,</typeparam>
        /// <param name="resourcePath">Absoluter pfad zu endpunkt</param>
        /// <param name="method">Methode</param>
        private HRApiResult<T> Request<T>(string resourcePath, Method method)
        {
            RestClient client = this.CreateClient();
            return  this.Request<T>(client, resourcePath, method);
        }

        /// <summary>
        /// Sendet eine requst auf die HRApi aus und erwartet keine parameter bzw wertet diese nicht aus.
        /// </summary>
        /// <typeparam name="T">Typ T Siehe doku,</typeparam>
        /// <param name="client">IRestClient zb vom Connection objekt</param>
        /// <param name="resourcePath">Absoluter pfad zu endpunkt</param>
        /// <param name="method">Methode</param>
        private HRApiResult<T> Request<T>(RestClient client, string resourcePath, Method method)
        {
            RestRequest request = this.CreateRequest(resourcePath, method);
            return  this.Request<T>(client, request);
        }

        /// <summary>
        /// Sendet eine requst auf die HRApi aus und erwartet keine parameter bzw wertet diese nicht aus.
        /// </summary>
        /// <typeparam name="T">Typ T Siehe doku,</typeparam>
        /// <param name="client">IRestClient zb vom Connection objekt</param>
        /// <param name="request">IRestRequest zb mit EndPoint</param>
        private HRApiResult<T> Request<T>(RestClient client, RestRequest request)
        {
            try
            {
                // Overrides any timeout given to CreateClient, so every request sent through here
                // waits up to 200 seconds.
                client.Timeout = 200000;  // 200sek Fix Timeoutfehler
                request.Timeout = 200000;  // 200sek Fix Timeoutfehler
                // Deserialization of the body happens inside this constructor, so a malformed body
                // is caught here and returned as StatusCode 0.
                return new HRApiResult<T>(client.Execute(request));
            }
            catch (Exception e)
            {
                return new HRApiResult<T>(e);
            }
        }

        #endregion

        #region of IDisposable

        private HRApisettings _connectionsettings; //Objekt für die Verbindungseinstellungen -> welche DB, welche URL, welches Benutzerkonto
        private RestResponseCookie authCookie = null; //Nach einer erfolgreichen Authentifizierung am HRApi stellt dieser einen Access-Token bereit
        private static Guid objectGUID = Guid.Parse("5BE63C2A-008B-4223-9407-3C93276B35F4"); //Schlüssel für das interne Anmeldeobjekt (nicht mehr verwendet)
        private static Guid applicationGUID = Guid.Parse("87efd58d-e6b7-418a-b546-6590ddede5ad"); //Schlüssel für die Anmeldung am HRApi (nicht mehr verwendet)
        private bool disposedValue = false; //clean-up-flag

        protected virtual void Dispose(bool disposing)
        {
            if (!this.disposedValue)
            {
                if (disposing)
                {
                    if (this._connectionsettings != null)
                    {
                        // Only drops the settings reference; the auth cookie is kept and there is
                        // no unmanaged resource to release.
                        this._connectionsettings = null;
                    }
                }
                this.disposedValue = true;
            }
        }

        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        #endregion
    }
}

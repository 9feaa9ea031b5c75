using System;
using System.Linq;
using System.Reflection;
using System.Xml.Linq;
using Belrevex.HR.Core;
using Belrevex.HR.Core.Models;
using RestSharp;
using Xunit;

namespace tests.cs
{
    /// <summary>HRConnector against the HR API stand-in (stubs/HrApi; URL from HRAPI_URL).</summary>
    public class HrConnectorTests
    {
        private static readonly string Url = Environment.GetEnvironmentVariable("HRAPI_URL") ?? "http://127.0.0.1:18080/";

        private static HRConnector Connect(string password = "Geheim!42") => new HRConnector(Url, "hrapi", password, "HR01", 1);

        [Fact]
        public void ApiTimeIsTheServersClock()
        {
            var result = Connect().GetApiTime();
            Assert.True(result.IsSuccess, result.ToString());
            Assert.InRange(result.Data, DateTime.Now.AddMinutes(-1), DateTime.Now.AddMinutes(1));
        }

        [Fact]
        public void AuthorizationAcceptsTheUserAndRefusesAWrongPassword()
        {
            Assert.Equal(204, Connect().Authorization().StatusCode);
            Assert.Equal(401, Connect("falsch").Authorization().StatusCode);
            Assert.False(Connect("falsch").GetMandators().IsSuccess);
        }

        [Fact]
        public void EmployeeListAndOneEmployee()
        {
            var connector = Connect();
            var list = connector.SearchEmployees2();
            Assert.True(list.IsSuccess, list.ToString());
            Assert.Equal(new[] { 1, 2, 3 }, list.Data.Select(e => e.AnNr));
            Assert.Equal("Karl von Berg", list.Data[2].Name.Fullname);
            Assert.True(list.Data[2].Exit < DateTime.Now);

            var employee = connector.GetEmployee(1);
            Assert.True(employee.IsSuccess, employee.ToString());
            Assert.Equal("Mustermann", employee.Data.Person.Nachname);
            Assert.Equal("Dr.", employee.Data.Person.Titel.Title);
            Assert.Equal(1, employee.Data.Key.MdNr);
            Assert.Equal(404, connector.GetEmployee(99).StatusCode);
        }

        [Fact]
        public void ApplicantsArePagedAndFilteredByCompany()
        {
            // 30 applicants in the data file, 27 of company 1: two pages of 25 and 5.
            var result = Connect().SearApplicants();
            Assert.True(result.IsSuccess, result.ToString());
            Assert.Equal(27, result.Data.Select(a => a.ApplicantId).Distinct().Count());
            Assert.All(result.Data, a => Assert.Equal("HR01", a.DBNr));
        }

        [Fact]
        public void DatabasesVersionAndCompanies()
        {
            var connector = Connect();
            Assert.Equal(new[] { "HR01", "HR02" }, connector.GetDatabases().Data.Select(d => d.Key));
            Assert.Equal("8.4", connector.GetVersion().Data.Version);
            Assert.Equal(new[] { "Muster GmbH", "Beispiel AG" }, connector.GetMandators().Data.Select(c => c.Name));
            Assert.Equal("Hamburg", connector.GetMandator(2).Data.Location);
        }

        [Fact]
        public void EmployeeSearchKeepsTheCompanysEmployees()
        {
            var result = Connect().SearchEmployees();
            Assert.True(result.IsSuccess, result.ToString());
            Assert.Equal(new[] { "Mustermann, Max", "Musterfrau, Erika", "Berg, Karl" }, result.Data.Select(e => e.Anzeigename));
        }

        [Fact]
        public void ExpiredCookieIsRenewed()
        {
            var connector = Connect();
            Assert.True(connector.GetMandators().IsSuccess);
            var field = typeof(HRConnector).GetField("authCookie", BindingFlags.NonPublic | BindingFlags.Instance);
            var cookie = (RestResponseCookie)field.GetValue(connector);
            cookie.TimeStamp = DateTime.Now.AddMinutes(-14);

            Assert.True(connector.GetMandators().IsSuccess);
            Assert.NotEqual(cookie.Value, ((RestResponseCookie)field.GetValue(connector)).Value);
        }

        [Fact]
        public void SettingsKeepThePasswordEncryptedAndRoundTripThroughXml()
        {
            var settings = new HRApisettings(Url, "hrapi", "Geheim!42", "HR01", 1) { Database = "HRTEST", Mandant = "Muster GmbH", Designation = "Test", AFilter = "Absage" };
            Assert.DoesNotContain("Geheim", settings.Password);
            Assert.Equal("Geheim!42", settings.PasswordResolved);
            Assert.Equal("*********", settings.PasswordChar);
            Assert.Equal(settings, settings.Copy());

            var container = new HRApiConnectionContainer();
            container.Data.Add(settings);
            var loaded = HRApiConnectionContainer.FromXML(new XElement("Settings", container.ToXml())).Data.Single();
            Assert.Equal(settings, loaded);
            Assert.Equal(settings.Id, loaded.Id);
            Assert.Equal("Absage", loaded.AFilter);
            Assert.Equal("Geheim!42", loaded.PasswordResolved);
        }
    }
}

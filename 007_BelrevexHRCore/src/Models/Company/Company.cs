/*
 * Holds one company's master data as a mutable object in which every property reads and writes its
 * own private field, with no checks or conversion. It extends HRApiRoot, so each instance also
 * carries whatever that base class defines. Nothing here assigns values, so unset fields keep the
 * C# defaults: null strings and arrays, zero numbers, false flags and DateTime.MinValue dates.
 */
using System;

namespace Belrevex.HR.Core.Models.Company
{
    public class Company : HRApiRoot
    {

        #region Properties

        /// <summary>
        /// Stored as a short, so only values from -32768 to 32767 fit, unlike DuevoMdNr, which is
        /// an int.
        /// </summary>
        private short mdNr;
        public short MdNr { get => mdNr; set => mdNr = value; }


        private string name;
        public string Name { get => name; set => name = value; }


        /// <summary>
        /// DateTime is a value type, so a period that was never assigned reads as DateTime.MinValue
        /// (year 1), not as null.
        /// </summary>
        private DateTime currentPeriod;
        public DateTime CurrentPeriod { get => currentPeriod; set => currentPeriod = value; }




        private DateTime lastPeriod;
        public DateTime LastPeriod { get => lastPeriod; set => lastPeriod = value; }


        private DateTime abrechnungsstart;
        public DateTime Abrechnungsstart { get => abrechnungsstart; set => abrechnungsstart = value; }


        private string companyNumber;
        public string CompanyNumber { get => companyNumber; set => companyNumber = value; }



        private string street;
        public string Street { get => street; set => street = value; }


        private string postCode;
        public string PostCode { get => postCode; set => postCode = value; }


        private string location;
        public string Location { get => location; set => location = value; }


        private string phone;
        public string Phone { get => phone; set => phone = value; }


        private string fax;
        public string Fax { get => fax; set => fax = value; }


        private string email;
        public string Email { get => email; set => email = value; }


        private string taxNumber;
        public string TaxNumber { get => taxNumber; set => taxNumber = value; }


        private string taxOfficeNumber;
        public string TaxOfficeNumber { get => taxOfficeNumber; set => taxOfficeNumber = value; }


        private int duevoMdNr;
        public int DuevoMdNr { get => duevoMdNr; set => duevoMdNr = value; }


        /// <summary>
        /// The element type is object, so callers must cast entries themselves. Both arrays stay
        /// null until assigned, and the setter keeps the caller's array reference rather than a
        /// copy.
        /// </summary>
        private object[] steuernummernListe;
        public object[] SteuernummernListe { get => steuernummernListe; set => steuernummernListe = value; }
        private object[] betriebsnummernListe;
        public object[] BetriebsnummernListe { get => betriebsnummernListe; set => betriebsnummernListe = value; }


        private string produktVariante;
        public string ProduktVariante { get => produktVariante; set => produktVariante = value; }


        /// <summary>
        /// These are plain ints with no range check, so any value, including a negative one, is
        /// stored as given.
        /// </summary>
        private int umlage;
        public int Umlage { get => umlage; set => umlage = value; }


        private int insolvenzgeldumlage;
        public int Insolvenzgeldumlage { get => insolvenzgeldumlage; set => insolvenzgeldumlage = value; }


        private bool kindergeldPflicht;
        public bool KindergeldPflicht { get => kindergeldPflicht; set => kindergeldPflicht = value; }


        private bool useCostUnits;
        public bool UseCostUnits { get => useCostUnits; set => useCostUnits = value; }



        private bool useCostCenter;
        public bool UseCostCenter { get => useCostCenter; set => useCostCenter = value; }



        private int erfassungLgaTextzeilen;
        public int ErfassungLgaTextzeilen { get => erfassungLgaTextzeilen; set => erfassungLgaTextzeilen = value; }

        #endregion
    }
}

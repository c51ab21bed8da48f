/*
 * Defines a DevExpress XPO persistent object for one mail action: who sent it from which machine,
 * the client's address data, invoice totals, reminder count, attached PDF and status. Every value
 * is a string in a public field that XPO maps to storage.
 */
using System;
using DevExpress.Xpo;

namespace CalleTix
{
    //see http://help.devexpress.com/#Xpo/CustomDocument2114
     class clsMailHistory : XPObject
     {
         public string Action;
         public string ActionDate;
         public string Username;
         public string Machinename;
         public string EmailFrom;
         public string ClientCode;
         public string Language;
         public string Company;
         public string Name;
         public string Name2;
         public string Street;
         public string Postcode;
         public string City;
         public string Country;
         public string Email;
         public string InvoicesTotal;
         public string InvoicesTotalExpired;
         public string MaxReminderNbr;
         public string PDFFileName;
         public string Status;
        #region XPO mandatory code

        public clsMailHistory()
            : base() { }
        /// <summary>
        /// Binds the new object to the given session, which then loads and saves it.
        /// </summary>
        public clsMailHistory(Session session)
            : base(session) { }
        #endregion XPO mandatory code

        public override void AfterConstruction()
        {
            base.AfterConstruction();
        }
    }
}

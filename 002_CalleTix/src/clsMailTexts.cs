/*
 * Holds the reminder-mail subject and body in four languages (NL, FR, EN, DE) and moves them to
 * and from an XML file whose root is PAReminderMailTexts. The file stores line breaks as ¿:
 * ReadXML turns each ¿ into Environment.NewLine and WriteXML does the reverse, so multi-line text
 * survives a round trip. Calling CreateDefaultXML before ReadXML ensures the file exists. WriteXML
 * needs all eight texts set, either by ReadXML or by the caller.
 */
using System;
using System.Linq;
using System.Xml;
using System.IO;
using System.Security;

namespace CalleTix
{
    class clsMailTexts
    {
        #region Local objects
        /// <summary>
        /// All eight texts start null and keep that value until ReadXML finds the matching element
        /// or a caller sets the property.
        /// </summary>
        private string stMailTextSubjectNL = null;
        private string stMailTextMessageNL = null;

        private string stMailTextSubjectFR = null;
        private string stMailTextMessageFR = null;

        private string stMailTextSubjectEN = null;
        private string stMailTextMessageEN = null;

        private string stMailTextSubjectDE = null;
        private string stMailTextMessageDE = null;
        #endregion Local objects

        #region Private local procedures
        /// <summary>
        /// Reads only the direct children of the first PAReminderMailTexts node, matched by exact
        /// element name. Unknown elements are skipped, and a missing element leaves its property
        /// unchanged. The file must contain that node, because SelectSingleNode returns null when
        /// it is absent.
        /// </summary>
        public void ReadXML(string strXMLFilename)
        {
            XmlDocument doc = new XmlDocument();
            // With no resolver, external resources referenced by the file are not loaded.
            doc.XmlResolver = null;
            doc.Load(strXMLFilename);
            // Get element from doc
            XmlNode root = doc.SelectSingleNode("//PAReminderMailTexts");
            foreach (XmlNode node in root.ChildNodes)
            {
                switch (node.Name)
                {
                    case "SubjectNL":
                        {
                            // For example, "Dear Sir,¿¿Thanks" becomes "Dear Sir," followed by two
                            // line breaks and then "Thanks".
                            StMailTextSubjectNL = node.InnerText.Replace("¿", Environment.NewLine);
                            break;
                        }
                    case "MessageNL":
                        {
                            StMailTextMessageNL = node.InnerText.Replace("¿", Environment.NewLine);
                            break;
                        }
                    case "SubjectFR":
                        {
                            StMailTextSubjectFR = node.InnerText.Replace("¿", Environment.NewLine);
                            break;
                        }
                    case "MessageFR":
                        {
                            StMailTextMessageFR = node.InnerText.Replace("¿", Environment.NewLine);
                            break;
                        }
                    case "SubjectEN":
                        {
                            StMailTextSubjectEN = node.InnerText.Replace("¿", Environment.NewLine);
                            break;
                        }
                    case "MessageEN":
                        {
                            StMailTextMessageEN = node.InnerText.Replace("¿", Environment.NewLine);
                            break;
                        }
                    case "SubjectDE":
                        {
                            StMailTextSubjectDE = node.InnerText.Replace("¿", Environment.NewLine);
                            break;
                        }
                    case "MessageDE":
                        {
                            StMailTextMessageDE = node.InnerText.Replace("¿", Environment.NewLine);
                            break;
                        }
                }
            }
        }

        /// <summary>
        /// Rebuilds the whole file from the eight properties and overwrites it. Each text has its
        /// newlines swapped for ¿ and is then escaped so &lt;, &gt;, &amp;, quotes and apostrophes
        /// can't break the markup; for example, "A &amp; B" is written as "A &amp;amp; B". A
        /// property that is still null makes Replace throw before anything is saved.
        /// </summary>
        public void WriteXML(string strXMLFilename)
        {
            var doc = new XmlDocument();
            doc.InnerXml =
                "<?xml version='1.0' encoding='UTF-8' ?><PAReminderMailTexts>" +
                "<SubjectNL>" + SecurityElement.Escape(StMailTextSubjectNL.Replace(Environment.NewLine, "¿")) + "</SubjectNL>" +
                "<MessageNL>" + SecurityElement.Escape(StMailTextMessageNL.Replace(Environment.NewLine, "¿")) + "</MessageNL>" +
                "<SubjectFR>" + SecurityElement.Escape(StMailTextSubjectFR.Replace(Environment.NewLine, "¿")) + "</SubjectFR>" +
                "<MessageFR>" + SecurityElement.Escape(StMailTextMessageFR.Replace(Environment.NewLine, "¿")) + "</MessageFR>" +
                "<SubjectEN>" + SecurityElement.Escape(StMailTextSubjectEN.Replace(Environment.NewLine, "¿")) + "</SubjectEN>" +
                "<MessageEN>" + SecurityElement.Escape(StMailTextMessageEN.Replace(Environment.NewLine, "¿")) + "</MessageEN>" +
                "<SubjectDE>" + SecurityElement.Escape(StMailTextSubjectDE.Replace(Environment.NewLine, "¿")) + "</SubjectDE>" +
                "<MessageDE>" + SecurityElement.Escape(StMailTextMessageDE.Replace(Environment.NewLine, "¿")) + "</MessageDE>" +
                "</PAReminderMailTexts>";
            // Save writes the document with the UTF-8 encoding named in its declaration.
            doc.Save(strXMLFilename);
        }

        /// <summary>
        /// Writes the built-in texts only when the file is absent, so an existing file is never
        /// overwritten. An existing file is only loaded, which throws if it isn't well-formed XML.
        /// No property is changed in either case.
        /// </summary>
        public void CreateDefaultXML(string strXMLFilename)
        {
            if (File.Exists(strXMLFilename))
            {
                XmlDocument doc = new XmlDocument();
                doc.XmlResolver = null;
                doc.Load(strXMLFilename);
            }
            else
            {
                XmlDocument doc = new XmlDocument();
                // The defaults use ¿ for line breaks, the same form ReadXML expects, so ¿¿ ends a
                // paragraph with a blank line.
                doc.InnerXml =
                     "<?xml version='1.0' encoding='UTF-8' ?><PAReminderMailTexts>" +
                     "<SubjectNL>Aanmaning</SubjectNL>" +
                     "<MessageNL>Geachte heer, mevrouw,¿¿" +
                               "Graag verwijzen wij u naar de bijlage van dit e-mail bericht, ¿" +
                               "hierin treft u uw openstaande rekeninguittreksels.¿¿" +
                               "Het PDF-bestand in bijlage kunt u openen met Adobe Reader.¿¿"+
                               "Met vriendelijke groeten</MessageNL>" +
                     "<SubjectFR>Rappel</SubjectFR>" +
                     "<MessageFR>Cher Monsieur, madame,¿¿" +
                               "Veuillez trouvez votre factures ouvertes dans annexe de ce mail.¿¿" +
                               "Vous pouvez ouvrir le fichier PDF dans Adobe Reader.¿¿" +
                               "Avec sincéres salutations¿</MessageFR>" +
                     "<SubjectEN>Reminder</SubjectEN>" +
                     "<MessageEN>Dear Sir, madam,¿¿" +
                                "Please find your outstanding invoices in this email attachment.¿¿" +
                                "The PDF-file can be opened with Adobe Reader.¿¿" +
                                "Yours Faithfully</MessageEN>" +
                     "<SubjectDE>Erinnerung</SubjectDE>" +
                     "<MessageDE>Sehr geehrter Herr, gnädige Frau, ¿¿" +
                                "Bitte finden Sie Ihre offenen Rechnungen in dieser E-Mail.¿¿" +
                                "The PDF-Dateien können mit Adobe Reader geöffnet werden</MessageDE>" +
                     "</PAReminderMailTexts>";
                doc.Save(strXMLFilename);
            }
        }
        #endregion Private local procedures

        #region Local Properties
        /// <summary>
        /// Plain accessors over the fields; the NL, FR, EN and DE pairs below follow the same
        /// pattern and apply no conversion.
        /// </summary>
        public string StMailTextSubjectNL
        {
            get { return this.stMailTextSubjectNL; }
            set { this.stMailTextSubjectNL = value; }
        }

        public string StMailTextMessageNL
        {
            get { return this.stMailTextMessageNL; }
            set { this.stMailTextMessageNL = value; }
        }

        public string StMailTextSubjectFR
        {
            get { return this.stMailTextSubjectFR; }
            set { this.stMailTextSubjectFR = value; }
        }

        public string StMailTextMessageFR
        {
            get { return this.stMailTextMessageFR; }
            set { this.stMailTextMessageFR = value; }
        }

        public string StMailTextSubjectEN
        {
            get { return this.stMailTextSubjectEN; }
            set { this.stMailTextSubjectEN = value; }
        }

        public string StMailTextMessageEN
        {
            get { return this.stMailTextMessageEN; }
            set { this.stMailTextMessageEN = value; }
        }

        public string StMailTextSubjectDE
        {
            get { return this.stMailTextSubjectDE; }
            set { this.stMailTextSubjectDE = value; }
        }

        public string StMailTextMessageDE
        {
            get { return this.stMailTextMessageDE; }
            set { this.stMailTextMessageDE = value; }
        }
        #endregion Local Properties
    }
}

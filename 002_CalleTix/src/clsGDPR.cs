/*
 * Loads client codes from an XML file. Codes made only of digits are stored as they are, and other
 * codes pass through a reversible text scramble. Encrypt and Decrypt are inverses built from three
 * steps: shifting each character code by one, reversing the character order, and substituting
 * letters and digits through ABCKEY's paired tables. ReadXML fills the list that GDPRClientsList
 * returns, so the property is null until ReadXML has run.
 */
using System;
using System.Linq;
using System.Xml;
using System.Text;
using System.Collections;

namespace CalleTix
{
    class clsGDPR
    {
        #region Local Fields
        /// <summary>
        /// Replaced by a new list on each ReadXML call; holds the codes as strings.
        /// </summary>
        ArrayList m_arrGDPRClientList;
        #endregion

        #region Private local procedures
        /// <summary>
        /// Undoes Encrypt in reverse order: substitutes each character back, lowers every character
        /// code by one, then reverses the whole string. Characters outside ASCII turn into '?'
        /// during the byte conversion, before the shift.
        /// </summary>
        public string Decrypt(string strEncryptedValue)
        {
            string v_temp = string.Empty;
            string v_result = string.Empty;
            string h_result = string.Empty;
            int i = 0;
            int il = 0;
            int ii = 0;
            byte b = 0;
            long l = 0;

            string strWord = string.Empty;

            il = strEncryptedValue.Length;
            i = 0;
            while (i < il)
            {
                strWord = strEncryptedValue.Substring(i, 1);
                strWord = ABCKEY(false, strWord);
                v_temp = v_temp + Convert.ToChar(strWord);
                i += 1;
            }

            // convert to string to byte array
            byte[] encodedBytes = Encoding.ASCII.GetBytes(v_temp);

            i = 0;
            while (i < il)
            {
                b = encodedBytes[i];
                long.TryParse(b.ToString(), out l);
                if (l == 1) { l = 257; }
                v_result = v_result + Convert.ToChar(l - 1);
                i += 1;
            }

            // Walks from the last character to the first, so h_result is v_result reversed.
            ii = il;
            while (ii > 0)
            {
                h_result = h_result + v_result.Substring(ii - 1, 1);
                ii -= 1;
            }

            return h_result;
        }

        /// <summary>
        /// Adds one to each ASCII code, then walks the shifted text backwards and substitutes each
        /// character. For example, "ab" shifts to "bc", is read backwards as "cb", and each letter
        /// then goes through ABCKEY. Characters outside ASCII become '?' (63) before the shift.
        /// </summary>
        public string Encrypt(string strDecryptedValue)
        {
            string strPacked = string.Empty;
            string v_temp = string.Empty;
            int i = 0;
            int il = 0;
            byte b = 0;
            long l = 0;
            string strWord = string.Empty;

            byte[] encodedBytes = Encoding.ASCII.GetBytes(strDecryptedValue);

            // il counts characters, which equals the byte array length because ASCII encoding
            // yields one byte per character.
            il = strDecryptedValue.Length;
            i = 0;
            while (i < il)
            {
                b = encodedBytes[i];
                long.TryParse(b.ToString(), out l);
                if (l == 256) { l = 0; }
                strPacked = strPacked + Convert.ToChar(l + 1);
                i += 1;
            }

            i = il;
            while (i > 0)
            {
                strWord = ABCKEY(true, strPacked.Substring(i - 1, 1));
                v_temp = v_temp + strWord;
                i -= 1;
            }

            return v_temp;
        }

        /// <summary>
        /// Each ClientCode element inside a GDPRClient element, under the first GDPRClients node,
        /// adds one entry; all other elements are ignored. The file must contain a GDPRClients
        /// node, because its children are read directly from the result of SelectSingleNode.
        /// </summary>
        public void ReadXML(string strXMLFilename)
        {
            this.m_arrGDPRClientList = new ArrayList();
            this.m_arrGDPRClientList.Clear();

            XmlDocument doc = new XmlDocument();
            // With no resolver, external resources referenced by the file are not fetched.
            doc.XmlResolver = null;
            doc.Load(strXMLFilename);
            // Get element from doc
            XmlNode root = doc.SelectSingleNode("//GDPRClients");
            foreach (XmlNode node in root.ChildNodes)
            {
                if (node.Name == "GDPRClient")
                {
                    foreach (XmlNode node1 in node.ChildNodes)
                    {
                        switch (node1.Name)
                        {
                            case "ClientCode":
                                {
                                    // An empty code also counts as all digits and is stored
                                    // unchanged. For example, "1042" is stored as it is, while
                                    // "xQ3" is decrypted first.
                                    if (node1.InnerText.All(char.IsDigit))
                                    {
                                        this.m_arrGDPRClientList.Add(node1.InnerText);
                                    }
                                    else
                                    {
                                        this.m_arrGDPRClientList.Add(Decrypt(node1.InnerText));
                                    }
                                    break;
                                }
                        }
                    }
                }
            }
        }

        public ArrayList GDPRClientsList
        {
            get { return this.m_arrGDPRClientList; }
        }

        /// <summary>
        /// Maps one character through parallel tables. Encrypting finds it in the plain alphabet or
        /// digit list and takes the character at the same index in the scrambled one; decrypting
        /// does the reverse. Characters found in no table come back unchanged.
        /// </summary>
        private string ABCKEY(bool blnEncrypt, string strValue)
        {
            string ABC = "ABCDEFGHIJKLMNOPQRSTUVWXYZ";
            string ABCRND = "EDPBXWUCQKRAZLVTHOJYNIGMSF";
            string abc = "abcdefghijklmnopqrstuvwxyz";
            string abcrnd = "edpbxwucqkrazlvthojynigmsf";
            string numbers = "0123456789";
            string rndnumbers = "4586390271";

            string functionReturnValue = strValue;
            int i;

            if (blnEncrypt)
            {
                i = ABC.IndexOf(strValue);
                if (i > -1) { functionReturnValue = ABCRND.Substring(i, 1); }

                i = abc.IndexOf(strValue);
                if (i > -1) { functionReturnValue = abcrnd.Substring(i, 1); }

                i = numbers.IndexOf(strValue);
                if (i > -1) { functionReturnValue = rndnumbers.Substring(i, 1); }
            }
            else
            {
                i = ABCRND.IndexOf(strValue);
                if (i > -1) { functionReturnValue = ABC.Substring(i, 1); }

                i = abcrnd.IndexOf(strValue);
                if (i > -1) { functionReturnValue = abc.Substring(i, 1); }

                i = rndnumbers.IndexOf(strValue);
                if (i > -1) { functionReturnValue = numbers.Substring(i, 1); }
            }

            return functionReturnValue;
        }
        #endregion
    }
}

using System.Collections.Generic;
using System.DirectoryServices;
using System.Text;

namespace PostinVastaanotto {
    class emailsearch {
        /// <summary>
        /// Finds in the organisation's directory the people whose givenName and sn begin with the
        /// given texts. It binds as the program's own domain does, so no server is named here.
        /// </summary>
        public List<Receiver> GetAddress(string firstName, string lastName) {
            List<Receiver> found = new List<Receiver>();
            DirectorySearcher searcher = new DirectorySearcher(new DirectoryEntry());
            searcher.Filter = "(&(givenName=" + Escape(firstName) + "*)(sn=" + Escape(lastName) + "*))";
            foreach (SearchResult result in searcher.FindAll()) {
                Receiver receiver = new Receiver();
                receiver.FirstName = Value(result, "givenName");
                receiver.LastName = Value(result, "sn");
                receiver.Fullname = Value(result, "displayName");
                receiver.Department = Value(result, "department");
                receiver.EmailAddress = Value(result, "mail");
                receiver.PhoneNumber = Value(result, "telephoneNumber");
                found.Add(receiver);
            }
            return found;
        }

        private static string Value(SearchResult result, string name) {
            ResultPropertyValueCollection values = result.Properties[name];
            return values.Count > 0 ? values[0].ToString() : string.Empty;
        }

        /// <summary>
        /// Escapes the characters that have a meaning in an LDAP filter, so a typed name is
        /// searched as it is.
        /// </summary>
        private static string Escape(string text) {
            StringBuilder escaped = new StringBuilder();
            foreach (char c in text) {
                if (c == '*' || c == '(' || c == ')' || c == '\\' || c == '\0')
                    escaped.Append('\\').Append(((int)c).ToString("x2"));
                else
                    escaped.Append(c);
            }
            return escaped.ToString();
        }
    }
}

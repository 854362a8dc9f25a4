/*
 * Stores a person's contact details and flattens them into the four-entry row used for the
 * DataTable and for the Mailed entry in the XML.
 */
namespace PostinVastaanotto{
    class Receiver{
        public string FirstName;
        public string LastName;
        public string EmailAddress;
        public string PhoneNumber;
        public string Department;
        public string Fullname;

        public string[] GetArray() {
            string[] temp = new string[4];
            // A null or empty Fullname falls back to the first and last name joined by a space, so
            // "A" and "B" give "A B".
            if (string.IsNullOrEmpty(Fullname)) {
                temp[0] = FirstName + " " + LastName;
            }
            else {
                temp[0] = Fullname;
            }
            
            temp[1] = Department;
            temp[2] = EmailAddress;
            temp[3] = PhoneNumber;
            return temp;
        }
    }
}

/*
 * Holds one delivery's details as public fields. GetMailedArray packs the package code and the
 * three email contact fields into a four-entry array in that order.
 */
namespace PostinVastaanotto{
    class PostalDelivery{
        public string packagecode;
        public string deliverydate;
        public string deliverycompany;
        public string sender;
        public string department;
        public string receiver;
        public string staffreceiver;
        /// <summary>
        /// When true, SendEmail takes its subject from the EmailCold setting instead of EmailTopic.
        /// </summary>
        public bool cold;
        public string emailreceiver;
        public string emailaddress;
        public string emailphone;

        public string[] GetMailedArray() {
            string[] mailed = new string[4];
            mailed[0] = packagecode;
            mailed[1] = emailreceiver;
            mailed[2] = emailaddress;
            mailed[3] = emailphone;
            return mailed;
        }
    }
}

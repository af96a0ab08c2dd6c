/*
 * Holds the fields of one mail message. The four write-only *List setters take a
 * semicolon-separated string and split it into the matching array property, and they turn an empty
 * string into null rather than an empty array.
 */
using System;
using System.Windows.Forms;

namespace BrameNo.LorveNo {
    public class MailMsg {

        // To list property
        public string ToList {
            set {
                // Split keeps empty entries and does not trim, so "a;b;" gives three items with an
                // empty last one, and "a; b" keeps the leading space on " b".
                if (value != "") {
                    this.To = value.Split(';');
                }
                else {
                    this.To = null;
                }
            }
        }

        // BCC list property
        public string BCCList {
            set {
                if (value != "") {
                    this.BCC = value.Split(';');
                }
                else {
                    this.BCC = null;
                }
            }
        }

        // CC list property
        public string CCList {
            set {
                if (value != "") {
                    this.CC = value.Split(';');
                }
                else {
                    this.CC = null;
                }
            }
        }

        // Attachments list property
        public string AttachmentsList {
            set {
                if (value != "") {
                    this.Attachments = value.Split(';');
                }
                else {
                    this.Attachments = null;
                }
            }
        }

        /// <summary>
        /// These arrays stay null until they are set directly or through a *List setter.
        /// </summary>
        public String[] To {
            get;
            set;
        }

        public String[] CC {
            get;
            set;
        }

        public String[] BCC {
            get;
            set;
        }

        public String[] Attachments {
            get;
            set;
        }

        public String Subject {
            get;
            set;
        }

        public String Body {
            get;
            set;
        }

        // "HIGH", "NORMAL", "LOW" or ""
        public String Priority {
            get;
            set;
        }


    }

}

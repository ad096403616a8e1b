/*
 * Turns an MMS into the gateway's two forms: a single v2 post line and an XML element. The line
 * post folds each slide's text into the message text, while the XML keeps each slide as its own
 * element.
 */
using System;
using System.Xml;
using System.Xml.Serialization;
using LorleDor.Common;

namespace LorleDor.MMS
{
    /// <summary>
    /// Sends an MMS via the gateway: its text and its slides' text ("M" marks the number, as
    /// "V" does for voice).
    /// </summary>
    [System.Serializable, XmlType("MMS", Namespace = "")]
    public class MMSMessage : MessageOut
    {
        private MMSSlides _slides = new MMSSlides();

        public MMSMessage() { }

        public MMSMessage(string Number, string MsgText)
        {
            this.PhoneNumber = Number;
            this.MessageText = MsgText;
        }

        /// <summary>
        /// Internal, so slides are added only from inside the library.
        /// </summary>
        internal MMSSlides Slides
        {
            get { return _slides; }
        }

        private string FullText()
        {
            string text = MessageText;
            foreach (MMSSlide slide in _slides)
                if (!string.IsNullOrEmpty(slide.SlideText)) text += " " + slide.SlideText;
            // Message "Hi" with slides "A" and "" gives "Hi A"; the empty slide adds nothing.
            return text.Trim();
        }

        internal override string PostString()
        {
            // ID 100000001 with delay 0 gives "100000001 M<PhoneNumber2> 0 0 0 <text>"; the two
            // fixed zeros fill the fields an SMS uses for validity and report.
            return string.Format("{0} M{1} {2} 0 0 {3}", MessageID, PhoneNumber2, Delay, FullText());
        }

        internal override void AddToXML(ref XmlNode MessagesNode)
        {
            XmlDocument Document = MessagesNode.OwnerDocument;
            XmlElement MessageNode = Document.CreateElement("MMSMessage");
            // -1 means no ID has been given yet, so the attribute is left out.
            if (MessageID != -1) MessageNode.SetAttribute("MessageID", MessageID.ToString());
            MessageNode.SetAttribute("PhoneNumber", PhoneNumber);
            // A zero delay is left out of the XML.
            if (Delay != 0) MessageNode.SetAttribute("Delay", Delay.ToString());
            XmlElement Text = Document.CreateElement("MessageText");
            Text.InnerText = MessageText;
            MessageNode.AppendChild(Text);
            foreach (MMSSlide slide in _slides)
            {
                XmlElement Slide = Document.CreateElement("Slide");
                Slide.InnerText = slide.SlideText;
                MessageNode.AppendChild(Slide);
            }
            MessagesNode.AppendChild(MessageNode);
        }
    }
}

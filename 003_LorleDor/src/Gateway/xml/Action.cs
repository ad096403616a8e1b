using System;

using System.Xml;
using System.Xml.Serialization;
using System.IO;

namespace LorleDor.Gateway.xml
{
    /// <summary>
    /// Base for every XML gateway request. Each subclass supplies the post body, its command name,
    /// and the types the serializer needs.
    /// </summary>
    internal abstract class Action : IAction
    {
        //Abstract Class to house all Actions that can be performed by using this framework
        private int _returnValue = 0;
        private string _returnText;

        protected XmlDocument xmlDoc = new XmlDocument();

        internal abstract string GetPost(Account account);

        [XmlIgnore()]
        public abstract ActionTypes ActionType { get; }

        [XmlAttribute("Command")]
        public abstract string CommandName { get; set; }


        /// <summary>
        /// Returns a list of Types to be built into the XML serializer
        /// </summary>
        internal virtual Type[] ExtraTypes(bool forPost)
        {
            // By default the serializer only needs to know the concrete action type; subclasses
            // with nested payloads add more types.
            return new Type[] { this.GetType() };
        }

        /// <summary>
        /// Add custom XML if available
        /// </summary>
        /// <param name="doc"></param>
        internal virtual void AddCustomXML(ref XmlDocument doc) { }

        [XmlIgnore()]
        internal int ReturnValue { get { return _returnValue; } set { _returnValue = value; } }

        [XmlIgnore()]
        internal string ReturnText { get { return _returnText; } set { _returnText = value; } }

        internal virtual Return ProcessResponse(string Response)
        {

            try
            {
                xmlDoc.LoadXml(Response);

                // Any well-formed reply whose root element is not "LorleDor" is refused before
                // deserialization is attempted.
                if (xmlDoc.DocumentElement.Name != "LorleDor")
                {
                    throw new Exceptions.InvalidResponseException();
                }

                // ExtraTypes(false) asks for the response-side types, which can differ from the
                // set used when building the post.
                XmlSerializer serializer = new XmlSerializer(typeof(Return), ExtraTypes(false));

                StringReader reader = new StringReader(Response);
                return (Return)serializer.Deserialize(reader);
            }
            catch (Exception ex)
            {
                // Every failure, including malformed XML and the wrong-root case above, is logged
                // and then reported as InvalidResponseException.
                LorleDor.Messaging.MessageController.Settings.Logger.WriteException(ex);
                throw new Exceptions.InvalidResponseException();
            }

        }
    }
}

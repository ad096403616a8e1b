using System;
using System.Reflection;
using System.Xml;
using System.Xml.Serialization;

namespace LorleDor.Gateway.xml
{
    /// <summary>
    /// Frames an XML gateway action: a LorleDor root carrying the account's User, Password and
    /// the library Version, holding an Action element whose attributes are the action's public
    /// [XmlAttribute] properties; the action then adds its own XML (AddCustomXML).
    /// </summary>
    internal class Header<T> where T : Action
    {
        private Account _account;
        private T _action;

        internal Header(Account account, T action)
        {
            _account = account;
            _action = action;
        }

        internal string Serialize()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement root = doc.CreateElement("LorleDor");
            root.SetAttribute("User", _account.User);
            root.SetAttribute("Password", _account.Password);
            root.SetAttribute("Version", Messaging.MessageController.Version);
            doc.AppendChild(root);

            XmlElement action = doc.CreateElement("Action");
            foreach (PropertyInfo p in typeof(T).GetProperties(BindingFlags.Public | BindingFlags.Instance))
            {
                XmlAttributeAttribute a = (XmlAttributeAttribute)Attribute.GetCustomAttribute(p, typeof(XmlAttributeAttribute));
                if (a == null) continue;
                object value = p.GetValue(_action, null);
                if (value != null) action.SetAttribute(string.IsNullOrEmpty(a.AttributeName) ? p.Name : a.AttributeName, value.ToString());
            }
            root.AppendChild(action);

            _action.AddCustomXML(ref doc);
            return doc.OuterXml;
        }
    }
}

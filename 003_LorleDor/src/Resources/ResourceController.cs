/*
 * Provides localized strings from resource sets embedded in this assembly, each named by this
 * namespace plus a locale name. The static constructor tries the current culture first and falls
 * back to en-AU. SetLanguage switches only when a ResourceManager for the locale can read the
 * ApplicationName string; otherwise it keeps the previous one. GetString returns an empty string
 * while no resource set has loaded.
 */
using System;
using System.Resources;
using System.Reflection;
using System.Globalization;
using System.Diagnostics;

namespace LorleDor.Resources
{
    internal static class ResourceController
    {
        private static ResourceManager _resMan;
        static ResourceController()
        {
            _resMan = null;
            _locale = "";
            if (! SetLanguage(CultureInfo.CurrentCulture.Name))
            {
                SetLanguage("en-AU");
            }

        }

        public static bool SetLanguage(string locale)
        {
            // A repeat request for the locale already loaded returns true without reloading; e.g.
            // calling SetLanguage("en-AU") twice builds only one ResourceManager.
            if (!string.IsNullOrEmpty(locale) && locale == _locale)
            {
                return true;
            }
            else
            {
                string nameSpace = typeof(ResourceController).Namespace + ".";
                ResourceManager res = null;
                try
                {
                    res = new ResourceManager(nameSpace + locale, Assembly.GetExecutingAssembly());
                    res.GetString("ApplicationName");
                }
                catch (Exception x)
                {
                    Debug.Write(x.ToString());
                    res = null; //ensure that if exception occured after object created
                    //the res object is cancelled
                }
                if (res != null)
                {
                    _resMan = res;
                    _locale = locale;
                    return true;
                }
                else
                    return false;

            }
        }

        public static string GetString(string Name)
        {
            if (_resMan == null)
                return "";
            else
                return _resMan.GetString(Name);
        }

        private static string _locale;
    }
}

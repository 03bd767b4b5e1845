using System;
using System.ComponentModel;
using System.Configuration;

namespace CYNONOR.Logging.Elmah.Config
{
    /// <summary>
    /// One module of the "elmahModules" section: its name, and the type of module to create.
    /// </summary>
    public class ElmahModuleElement : ConfigurationElement
    {
        [ConfigurationProperty("name", IsRequired = true, IsKey = true)]
        public string Name
        {
            get { return (string)base["name"]; }
            set { base["name"] = value; }
        }

        [ConfigurationProperty("type", IsRequired = true)]
        [TypeConverter(typeof(TypeNameConverter))]
        public Type Type
        {
            get { return (Type)base["type"]; }
            set { base["type"] = value; }
        }
    }
}

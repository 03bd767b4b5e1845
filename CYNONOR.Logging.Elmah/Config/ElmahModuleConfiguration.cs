/*
 * Defines an "elmahModules" configuration section holding a collection of module elements, each
 * keyed by its Name, which the error signaler reads to decide which module types to load.
 */
using System.Configuration;

namespace CYNONOR.Logging.Elmah.Config
{
    public class ElmahModuleConfiguration : ConfigurationSection
    {
        /// <summary>
        /// IsDefaultCollection lets module entries sit directly inside the section element without
        /// a wrapping "modules" element.
        /// </summary>
        [ConfigurationProperty("modules", IsDefaultCollection = true)]
        public ElmahModuleCollection Modules
        {
            get { return (ElmahModuleCollection)base["modules"]; }
            set { base["modules"] = value; }
        }
    }

    [ConfigurationCollection(typeof(ElmahModuleElement))]
    public class ElmahModuleCollection : ConfigurationElementCollection
    {
        protected override ConfigurationElement CreateNewElement()
        {
            return new ElmahModuleElement();
        }

        protected override object GetElementKey(System.Configuration.ConfigurationElement element)
        {
            var moduleElement = element as ElmahModuleElement;
            if (moduleElement == null) throw (new System.ArgumentNullException());
            // Name is the key that identifies each entry within the collection.
            return moduleElement.Name;
        }
    }
}

using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.Resources;

namespace IXVEVO.DeviceAutomation.Jedi.OmniUserInteraction
{
    /// <summary>
    /// A strongly-typed resource class for looking up the user interaction scripts.
    /// </summary>
    [GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
    [DebuggerNonUserCode]
    internal class OmniTesterScript
    {
        private static ResourceManager resourceMan;
        private static CultureInfo resourceCulture;

        internal OmniTesterScript()
        {
        }

        /// <summary>
        /// Returns the cached ResourceManager instance used by this class.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                {
                    var temp = new ResourceManager("IXVEVO.DeviceAutomation.Jedi.OmniUserInteraction.OmniTesterScript", typeof(OmniTesterScript).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }

        /// <summary>
        /// Overrides the current thread's CurrentUICulture property for all
        /// resource lookups using this strongly typed resource class.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        internal static CultureInfo Culture
        {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        /// <summary>
        /// Looks up the user interaction scripts that are loaded into the browser.
        /// </summary>
        internal static string UserInteractionScripts
        {
            get { return ResourceManager.GetString("UserInteractionScripts", resourceCulture); }
        }
    }
}

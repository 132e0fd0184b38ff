namespace Sage.PEP.Client {
    
    
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Resources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        internal Resources() {
        }
        
        /// <summary>
        ///   Returns the cached ResourceManager instance used by this class.
        /// </summary>
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Sage.PEP.Client.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Overrides the current thread's CurrentUICulture property for all
        ///   resource lookups using this strongly typed resource class.
        /// </summary>
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SOFTWARE\PEP.
        /// </summary>
        internal static string REGKEY_PEP {
            get {
                return ResourceManager.GetString("REGKEY_PEP", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to SOFTWARE\PEP\Applications.
        /// </summary>
        internal static string REGKEY_PEP_APP {
            get {
                return ResourceManager.GetString("REGKEY_PEP_APP", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to GlobalDisable.
        /// </summary>
        internal static string REGKEY_PEP_GLOBALDISABLE {
            get {
                return ResourceManager.GetString("REGKEY_PEP_GLOBALDISABLE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to DisableSSL.
        /// </summary>
        internal static string REGKEY_SSL_DISABLE {
            get {
                return ResourceManager.GetString("REGKEY_SSL_DISABLE", resourceCulture);
            }
        }
    }
}

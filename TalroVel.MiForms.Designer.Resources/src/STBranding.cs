/*
 * Gives code inside this assembly typed read access to the STBranding string table. One
 * ResourceManager, built on first use, serves every property, and an optional Culture override is
 * passed with each lookup. Each string property fetches the entry with its own name and returns
 * null when the table lacks it.
 */
#pragma warning disable 1591

namespace TalroVel.MiForms.Designer.Resources {
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    internal class STBranding {
        
        /// <summary>
        /// Stays null until ResourceManager is first read; the getter then creates it and caches it
        /// here.
        /// </summary>
        private static global::System.Resources.ResourceManager resourceMan;
        
        /// <summary>
        /// Null by default, in which case GetString uses the current UI culture.
        /// </summary>
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        /// <summary>
        /// The class has no instance state; all its members are static.
        /// </summary>
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal STBranding() {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                // The base name must match the embedded table, or every GetString call throws
                // MissingManifestResourceException instead of returning null.
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("TalroVel.MiForms.Designer.Resources.STBranding", typeof(STBranding).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        internal static string CHM_File {
            get {
                // Passes resourceCulture explicitly so the Culture override applies, whereas
                // Branding.Get always uses the current UI culture.
                return ResourceManager.GetString("CHM_File", resourceCulture);
            }
        }
        
        internal static string Copyright {
            get {
                return ResourceManager.GetString("Copyright", resourceCulture);
            }
        }
        
        internal static string File_Path {
            get {
                return ResourceManager.GetString("File_Path", resourceCulture);
            }
        }
        
        internal static string ProductFamily {
            get {
                return ResourceManager.GetString("ProductFamily", resourceCulture);
            }
        }
        
        internal static string ProductName {
            get {
                return ResourceManager.GetString("ProductName", resourceCulture);
            }
        }
        
        internal static string Vendor {
            get {
                return ResourceManager.GetString("Vendor", resourceCulture);
            }
        }
        
        internal static string VendorURL {
            get {
                return ResourceManager.GetString("VendorURL", resourceCulture);
            }
        }
    }
}

namespace Jalnoto.UcumDemo.Properties {
    using System;
    
    
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Resources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Resources() {
        }
        
        /// <summary>
        ///   Returns the cached ResourceManager instance used by this class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Jalnoto.UcumDemo.Properties.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Overrides the current thread's CurrentUICulture property for all
        ///   resource lookups using this strongly typed resource class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Conversion error.
        /// </summary>
        internal static string Caption_ConversionError {
            get {
                return ResourceManager.GetString("Caption_ConversionError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Error.
        /// </summary>
        internal static string Caption_Error {
            get {
                return ResourceManager.GetString("Caption_Error", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Technical error.
        /// </summary>
        internal static string Caption_TechnicalError {
            get {
                return ResourceManager.GetString("Caption_TechnicalError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The conversion failed: {0}.
        /// </summary>
        internal static string Error_ConversionError {
            get {
                return ResourceManager.GetString("Error_ConversionError", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to &apos;{0}&apos; is not a valid number..
        /// </summary>
        internal static string Error_InvalidValue {
            get {
                return ResourceManager.GetString("Error_InvalidValue", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to A technical error occurred, the program will close: {0}.
        /// </summary>
        internal static string Error_TechnicalException {
            get {
                return ResourceManager.GetString("Error_TechnicalException", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The units have the same canonical form and can be converted into each other..
        /// </summary>
        internal static string Info_Convertable {
            get {
                return ResourceManager.GetString("Info_Convertable", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The unit is valid..
        /// </summary>
        internal static string Info_ValidUnit {
            get {
                return ResourceManager.GetString("Info_ValidUnit", resourceCulture);
            }
        }
    }
}

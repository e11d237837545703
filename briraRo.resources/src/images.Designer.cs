namespace briraRo.resources {
    /// <summary>
    ///   Holds the image sets. The plug-ins write images.common.X with only
    ///   "using briraRo.resources;", so images is a class rather than a namespace.
    /// </summary>
    public class images {
        
        /// <summary>
        ///   A strongly-typed resource class, for looking up localized strings, etc.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
        public class common {
            
            private static global::System.Resources.ResourceManager resourceMan;
            
            private static global::System.Globalization.CultureInfo resourceCulture;
            
            [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
            internal common() {
            }
            
            /// <summary>
            ///   Returns the cached ResourceManager instance used by this class.
            /// </summary>
            [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
            public static global::System.Resources.ResourceManager ResourceManager {
                get {
                    if (object.ReferenceEquals(resourceMan, null)) {
                        global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("briraRo.resources.images.common", typeof(common).Assembly);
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
            public static global::System.Globalization.CultureInfo Culture {
                get {
                    return resourceCulture;
                }
                set {
                    resourceCulture = value;
                }
            }
            
            /// <summary>
            ///   Looks up a localized resource of type System.Drawing.Bitmap.
            /// </summary>
            public static System.Drawing.Bitmap briraRo_chapters {
                get {
                    object obj = ResourceManager.GetObject("briraRo_chapters", resourceCulture);
                    return ((System.Drawing.Bitmap)(obj));
                }
            }
            
            /// <summary>
            ///   Looks up a localized resource of type System.Drawing.Bitmap.
            /// </summary>
            public static System.Drawing.Bitmap briraRo_exam {
                get {
                    object obj = ResourceManager.GetObject("briraRo_exam", resourceCulture);
                    return ((System.Drawing.Bitmap)(obj));
                }
            }
            
            /// <summary>
            ///   Looks up a localized resource of type System.Drawing.Bitmap.
            /// </summary>
            public static System.Drawing.Bitmap briraRo_exams {
                get {
                    object obj = ResourceManager.GetObject("briraRo_exams", resourceCulture);
                    return ((System.Drawing.Bitmap)(obj));
                }
            }
            
            /// <summary>
            ///   Looks up a localized resource of type System.Drawing.Bitmap.
            /// </summary>
            public static System.Drawing.Bitmap briraRo_groupassign {
                get {
                    object obj = ResourceManager.GetObject("briraRo_groupassign", resourceCulture);
                    return ((System.Drawing.Bitmap)(obj));
                }
            }
            
            /// <summary>
            ///   Looks up a localized resource of type System.Drawing.Bitmap.
            /// </summary>
            public static System.Drawing.Bitmap briraRo_groups {
                get {
                    object obj = ResourceManager.GetObject("briraRo_groups", resourceCulture);
                    return ((System.Drawing.Bitmap)(obj));
                }
            }
            
            /// <summary>
            ///   Looks up a localized resource of type System.Drawing.Bitmap.
            /// </summary>
            public static System.Drawing.Bitmap briraRo_myexams {
                get {
                    object obj = ResourceManager.GetObject("briraRo_myexams", resourceCulture);
                    return ((System.Drawing.Bitmap)(obj));
                }
            }
            
            /// <summary>
            ///   Looks up a localized resource of type System.Drawing.Bitmap.
            /// </summary>
            public static System.Drawing.Bitmap Mark {
                get {
                    object obj = ResourceManager.GetObject("Mark", resourceCulture);
                    return ((System.Drawing.Bitmap)(obj));
                }
            }
            
            /// <summary>
            ///   Looks up a localized resource of type System.Drawing.Bitmap.
            /// </summary>
            public static System.Drawing.Bitmap UnMark {
                get {
                    object obj = ResourceManager.GetObject("UnMark", resourceCulture);
                    return ((System.Drawing.Bitmap)(obj));
                }
            }
        }
    }
}

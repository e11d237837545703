/*
 * Defines a tree node for the Infragistics UltraTree that carries nine string keys and three
 * integers, ID, FK and Level, next to its text. It also has helpers to build child nodes and to
 * open the path up to the root. The constructors and the Add overloads use one positional order:
 * Text, Key1 to Key9, ID, FK, Level. Each Add overload builds a ctlTreeNode, fills its fields from
 * the arguments, appends it to this node's Nodes collection and returns it, so callers can keep
 * adding below it. ExpandToTOP follows Parent links upward, expands each ancestor in turn, and
 * needs every ancestor to be a ctlTreeNode.
 */
using System;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.Win.UltraWinExplorerBar;
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinGrid.ExcelExport;
using Infragistics.Win.UltraWinGrid.DocumentExport;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinTree;
using excel = Infragistics.Documents.Excel;



namespace bradavel.windows.controls.trees.foundation
{
	/// <summary>
	/// Tree node that carries nine free-text keys plus an integer ID, FK and Level alongside the
	/// node text. Every constructor sets all of these fields, so a key that is not passed reads as
	/// an empty string rather than null.
	/// </summary>
	public class ctlTreeNode : Infragistics.Win.UltraWinTree.UltraTreeNode
	{
        #region Variables

		/// <summary>
		/// The nine keys start as empty strings, so readers can compare them without a null check
		/// unless a caller later assigns null through a setter.
		/// </summary>
		private System.String private_Key1="";
        private System.String private_Key2="";
        private System.String private_Key3="";
        private System.String private_Key4="";
        private System.String private_Key5="";
        private System.String private_Key6="";
        private System.String private_Key7="";
        private System.String private_Key8="";
        private System.String private_Key9="";

        /// <summary>
        /// ID, FK and Level default to 0 in every constructor that does not receive them.
        /// </summary>
        private System.Int32 private_ID = 0;
        private System.Int32 private_FK = 0;
        private System.Int32 private_Level = 0;
        #endregion
        
        /// <summary>
        /// Each constructor overload takes one more argument in the fixed order Text, Key1 to Key9,
        /// ID, FK, Level. Every field after the last argument passed is reset to "" or 0.
        /// </summary>
        public ctlTreeNode():base()
        {
            // base() receives no text, so Text is set here through the property, and the node text
            // starts as the empty string.
            this.Text="";
            // The keys are assigned through the properties, which write straight into the private
            // fields. The result matches the field initializers, and any logic later added to a
            // setter would also run during construction.
            this.Key1="";
            this.Key2="";
            this.Key3="";
            this.Key4="";
            this.Key5="";
            this.Key6="";
            this.Key7="";
            this.Key8="";
            this.Key9="";

            // The integers end at 0, the same values the field declarations start with. A node
            // built this way therefore matches one built by the one-argument constructor with
            // empty text in every key and integer field.
            this.ID = 0;
            this.FK = 0;
            this.Level = 0;
        }


        /// <summary>
        /// Text is handed to the base constructor and then assigned again, so the node text matches
        /// the argument in either case.
        /// </summary>
        public ctlTreeNode(System.String _Text)
            : base(_Text)
        {
            // A null _Text goes to the base and to Text as given. Nothing here replaces it with an
            // empty string, as is done for the keys this constructor fills itself.
            this.Text=_Text;
            this.Key1="";
            this.Key2="";
            this.Key3="";
            this.Key4="";
            this.Key5="";
            this.Key6="";
            this.Key7="";
            this.Key8="";
            this.Key9="";
            
            this.ID = 0;
            this.FK = 0;
            this.Level = 0;

        }

        public ctlTreeNode(System.String _Text,System.String _Key1)
            : base(_Text)
        {
            this.Text=_Text;
            // _Key1 is stored as passed, so a null argument leaves Key1 null while the keys that
            // were not supplied become empty strings. The same holds for every key argument in the
            // longer overloads.
            this.Key1=_Key1;
            this.Key2 = "";
            this.Key3 = "";
            this.Key4 = "";
            this.Key5 = "";
            this.Key6 = "";
            this.Key7 = "";
            this.Key8 = "";
            this.Key9 = "";
            
            this.ID = 0;
            this.FK = 0;
            this.Level = 0;
        }

        public ctlTreeNode(System.String _Text,System.String _Key1,System.String _Key2)
            : base(_Text)
        {
            this.Text=_Text;
            this.Key1=_Key1;
            this.Key2=_Key2;
            this.Key3 = "";
            this.Key4 = "";
            this.Key5 = "";
            this.Key6 = "";
            this.Key7 = "";
            this.Key8 = "";
            this.Key9 = "";
            
            this.ID = 0;
            this.FK = 0;
            this.Level = 0;
        }

        public ctlTreeNode(System.String _Text, System.String _Key1, System.String _Key2, System.String _Key3)
            : base(_Text)
        {
            this.Text=_Text;
            this.Key1=_Key1;
            this.Key2=_Key2;
            this.Key3=_Key3;
            this.Key4 = "";
            this.Key5 = "";
            this.Key6 = "";
            this.Key7 = "";
            this.Key8 = "";
            this.Key9 = "";
            
            this.ID = 0;
            this.FK = 0;
            this.Level = 0;
        }

        /// <summary>
        /// Example: new ctlTreeNode("T","a","b","c","d") sets Key1 to Key4 to a, b, c and d, sets
        /// Key5 to Key9 to empty strings, and leaves ID, FK and Level at 0.
        /// </summary>
        public ctlTreeNode(System.String _Text, System.String _Key1, System.String _Key2, System.String _Key3, System.String _Key4)
            : base(_Text)
        {
            this.Text=_Text;
            this.Key1=_Key1;
            this.Key2=_Key2;
            this.Key3=_Key3;
            this.Key4=_Key4;
            this.Key5="";
            this.Key6 = "";
            this.Key7 = "";
            this.Key8 = "";
            this.Key9 = "";
            
            this.ID = 0;
            this.FK = 0;
            this.Level = 0;
        }

        public ctlTreeNode(System.String _Text, System.String _Key1, System.String _Key2, System.String _Key3, System.String _Key4, System.String _Key5)
            : base(_Text)
        {
            this.Text=_Text;
            this.Key1=_Key1;
            this.Key2=_Key2;
            this.Key3=_Key3;
            this.Key4=_Key4;
            this.Key5 = _Key5;
            this.Key6 = "";
            this.Key7 = "";
            this.Key8 = "";
            this.Key9 = "";
            
            this.ID = 0;
            this.FK = 0;
            this.Level = 0;
        }

        public ctlTreeNode(System.String _Text, System.String _Key1, System.String _Key2, System.String _Key3, System.String _Key4, System.String _Key5, System.String _Key6)
            : base(_Text)
        {
            this.Text=_Text;
            this.Key1=_Key1;
            this.Key2=_Key2;
            this.Key3=_Key3;
            this.Key4=_Key4;
            this.Key5 = _Key5;
            this.Key6 = _Key6;
            this.Key7 = "";
            this.Key8 = "";
            this.Key9 = "";
            
            this.ID = 0;
            this.FK = 0;
            this.Level = 0;
        }

        public ctlTreeNode(System.String _Text, System.String _Key1, System.String _Key2, System.String _Key3, System.String _Key4, System.String _Key5, System.String _Key6, System.String _Key7)
            : base(_Text)
        {
            this.Text=_Text;
            this.Key1=_Key1;
            this.Key2=_Key2;
            this.Key3=_Key3;
            this.Key4=_Key4;
            this.Key5 = _Key5;
            this.Key6 = _Key6;
            this.Key7 = _Key7;
            this.Key8 = "";
            this.Key9 = "";
            
            this.ID = 0;
            this.FK = 0;
            this.Level = 0;
        }

        public ctlTreeNode(System.String _Text, System.String _Key1, System.String _Key2, System.String _Key3, System.String _Key4, System.String _Key5, System.String _Key6, System.String _Key7, System.String _Key8)
            : base(_Text)
        {
            this.Text=_Text;
            this.Key1=_Key1;
            this.Key2=_Key2;
            this.Key3=_Key3;
            this.Key4=_Key4;
            this.Key5=_Key5;
            this.Key6=_Key6;
            this.Key7=_Key7;
            this.Key8=_Key8;
            this.Key9 = "";
            this.ID = 0;
            this.FK = 0;
            this.Level = 0;
        }

        public ctlTreeNode(System.String _Text, System.String _Key1, System.String _Key2, System.String _Key3, System.String _Key4, System.String _Key5, System.String _Key6, System.String _Key7, System.String _Key8, System.String _Key9)
            : base(_Text)
        {
            this.Text=_Text;
            this.Key1=_Key1;
            this.Key2=_Key2;
            this.Key3=_Key3;
            this.Key4=_Key4;
            this.Key5=_Key5;
            this.Key6=_Key6;
            this.Key7=_Key7;
            this.Key8=_Key8;
            this.Key9=_Key9;
            
            // All nine keys come from the caller here, but ID, FK and Level stay 0. Only the
            // overloads with integer parameters set them.
            this.ID = 0;
            this.FK = 0;
            this.Level = 0;
        }

        /// <summary>
        /// From this overload on, the integer arguments follow the nine keys, so all nine keys must
        /// be supplied to set ID.
        /// </summary>
        public ctlTreeNode(System.String _Text, System.String _Key1, System.String _Key2, System.String _Key3, System.String _Key4, System.String _Key5, System.String _Key6, System.String _Key7, System.String _Key8, System.String _Key9,int _ID)
            : base(_Text)
        {
            this.Text=_Text;
            this.Key1=_Key1;
            this.Key2=_Key2;
            this.Key3=_Key3;
            this.Key4=_Key4;
            this.Key5=_Key5;
            this.Key6=_Key6;
            this.Key7=_Key7;
            this.Key8=_Key8;
            this.Key9=_Key9;
            
            // _ID is stored as given, including 0 or negative values. A node built with ID 0
            // therefore cannot be told apart from one built by a shorter overload.
            this.ID = _ID;
            this.FK = 0;
            this.Level = 0;
        }

        /// <summary>
        /// Example: new ctlTreeNode("Order","","","","","","","","","",12,4) yields ID 12, FK 4 and
        /// Level 0. Setting Level needs the thirteen-argument overload below.
        /// </summary>
        public ctlTreeNode(System.String _Text, System.String _Key1, System.String _Key2, System.String _Key3, System.String _Key4, System.String _Key5, System.String _Key6, System.String _Key7, System.String _Key8, System.String _Key9, int _ID,Int32 _FK)
            : base(_Text)
        {
            this.Text=_Text;
            this.Key1=_Key1;
            this.Key2=_Key2;
            this.Key3=_Key3;
            this.Key4=_Key4;
            this.Key5=_Key5;
            this.Key6=_Key6;
            this.Key7=_Key7;
            this.Key8=_Key8;
            this.Key9=_Key9;
            
            this.ID = _ID;
            this.FK = _FK;
            this.Level = 0;
        }

        /// <summary>
        /// This is the only constructor that sets Level. The others leave it at 0.
        /// </summary>
        public ctlTreeNode(System.String _Text, System.String _Key1, System.String _Key2, System.String _Key3, System.String _Key4, System.String _Key5, System.String _Key6, System.String _Key7, System.String _Key8, System.String _Key9, int _ID,Int32 _FK,Int32 _Level)
            : base(_Text)
        {
            this.Text=_Text;
            this.Key1=_Key1;
            this.Key2=_Key2;
            this.Key3=_Key3;
            this.Key4=_Key4;
            this.Key5=_Key5;
            this.Key6=_Key6;
            this.Key7=_Key7;
            this.Key8=_Key8;
            this.Key9=_Key9;
            
            this.ID = _ID;
            this.FK = _FK;
            // Level is whatever the caller passes and is not derived from where the node sits in
            // the tree. A node built with Level 1 still reports 1 after it is added three levels
            // deep.
            this.Level = _Level;
        }



        #region Public Properties

            /// <summary>
            /// The setters store the value unchanged and do no null or length check, so a caller
            /// can replace the "" default with null.
            /// </summary>
            public System.String Key1
            {
                get
                {
                    // Returns the stored reference directly. Key1 holds "" after construction
                    // unless a constructor argument or a later set stored null or another string.
                    return this.private_Key1;
                }
                set
                {
                    // Setting a key changes only this node. Children created earlier by Add
                    // received their own key values and are not updated.
                    this.private_Key1 = value;
                }
            }

            public System.String Key2
            {
                get
                {
                    return this.private_Key2;
                }
                set
                {
                    this.private_Key2 = value;
                }
            }

            public System.String Key3
            {
                get
                {
                    return this.private_Key3;
                }
                set
                {
                    this.private_Key3 = value;
                }
            }

            public System.String Key4
            {
                get
                {
                    return this.private_Key4;
                }
                set
                {
                    this.private_Key4 = value;
                }
            }

            public System.String Key5
            {
                get
                {
                    return this.private_Key5;
                }
                set
                {
                    this.private_Key5 = value;
                }
            }

            public System.String Key6
            {
                get
                {
                    return this.private_Key6;
                }
                set
                {
                    this.private_Key6 = value;
                }
            }

            public System.String Key7
            {
                get
                {
                    return this.private_Key7;
                }
                set
                {
                    this.private_Key7 = value;
                }
            }

            public System.String Key8
            {
                get
                {
                    return this.private_Key8;
                }
                set
                {
                    this.private_Key8 = value;
                }
            }

            public System.String Key9
            {
                get
                {
                    return this.private_Key9;
                }
                set
                {
                    this.private_Key9 = value;
                }
            }

            /// <summary>
            /// ID, FK and Level are plain integers with no range check. Any meaning beyond the
            /// value stored belongs to the callers.
            /// </summary>
            public Int32 ID
            {
                get
                {
                    // ID is returned exactly as stored. Neither the constructors nor Add compare
                    // it with other nodes, so two nodes in the same tree can share an ID.
                    return this.private_ID;
                }
                set
                {
                    // Changing ID after the node is in a tree does not update the FK of its
                    // children, since each node stores its FK on its own.
                    this.private_ID = value;
                }
            }

            public Int32 FK
            {
                get
                {
                    // FK is independent of ID and of Parent. Reading or setting it does not follow
                    // or change any tree link.
                    return this.private_FK;
                }
                set
                {
                    this.private_FK = value;
                }
            }

            public Int32 Level
            {
                get
                {
                    // Reading Level does not look at Parent or count ancestors. It returns the
                    // stored integer even after the node is moved under another node.
                    return this.private_Level;
                }
                set
                {
                    this.private_Level = value;
                }
            }


            #endregion


            #region Public Methods

                #region Misc

                    /// <summary>
                    /// MemberwiseClone is a shallow copy. The strings and integers are copied as
                    /// values, but any reference-type state held by the base node is shared with
                    /// the original rather than duplicated.
                    /// </summary>
                    public Object Clone()
                    {
                        // The result is typed Object, so callers cast it back to ctlTreeNode. The
                        // copy starts with the same Key1 to Key9, ID, FK and Level as this node.
                        // Setting a field on either node afterwards does not change the other,
                        // because each set replaces that node's own field.
                        return this.MemberwiseClone(); 
                    }

                #endregion

                #region Add

                        // Add
                        #region Add
                        public virtual ctlTreeNode Add()
                        {
                                // The child is created with empty text through the one-argument
                                // constructor rather than the parameterless one. Both leave all
                                // keys empty and all integers at 0.
                                ctlTreeNode TreeNode = new ctlTreeNode("");
                                // The new child receives the Text, keys, ID, FK and Level, and
                                // this node keeps its own. Every Add overload follows the same
                                // pattern.
                                TreeNode.Text="";
                                TreeNode.Key1="";
                                TreeNode.Key2="";
                                TreeNode.Key3="";
                                TreeNode.Key4="";
                                TreeNode.Key5="";
                                TreeNode.Key6="";
                                TreeNode.Key7="";
                                TreeNode.Key8="";
                                TreeNode.Key9="";

                                // The explicit zeros keep the child's ID, FK and Level independent
                                // of this node. A child added under a node with ID 7 still starts
                                // at ID 0.
                                TreeNode.ID = 0;
                                TreeNode.FK = 0;
                                TreeNode.Level = 0;
                                // The child is added as the ctlTreeNode created above, since
                                // Nodes.Add with a text returns a plain UltraTreeNode.
                                this.Nodes.Add(TreeNode);
                                // The returned reference is the same object now held in Nodes.
                                // Setting a field on it after Add changes the node in the tree:
                                // parent.Add().Key1 = "x" leaves the new child with Key1 "x".
                                return TreeNode;

                        }


                        /// <summary>
                        /// Like every Add overload, this adds a child whose fields are set from the
                        /// arguments. Here the child receives only _Text and its keys and IDs stay
                        /// empty.
                        /// </summary>
                        public virtual ctlTreeNode Add(System.String _Text)
                        {
                                // The constructor already sets Text and empties the keys, and the
                                // assignments below set the same values again. The child's fields
                                // are therefore fixed by this method no matter what the
                                // one-argument constructor does.
                                ctlTreeNode TreeNode = new ctlTreeNode(_Text);
                                TreeNode.Text=_Text;
                                TreeNode.Key1="";
                                TreeNode.Key2="";
                                TreeNode.Key3="";
                                TreeNode.Key4="";
                                TreeNode.Key5="";
                                TreeNode.Key6="";
                                TreeNode.Key7="";
                                TreeNode.Key8="";
                                TreeNode.Key9="";

                                TreeNode.ID = 0;
                                TreeNode.FK = 0;
                                TreeNode.Level = 0;
                                // Every field is filled before the child joins this node's Nodes
                                // collection. Code that finds the child there after Add returns
                                // sees the final values.
                                this.Nodes.Add(TreeNode);
                                // Returning the child lets calls chain. root.Add("A").Add("B")
                                // puts A under root and B under A, each with empty keys and zero
                                // integers.
                                return TreeNode;

                        }

                        public virtual ctlTreeNode Add(System.String _Text,System.String _Key1)
                        {
                                ctlTreeNode TreeNode = new ctlTreeNode(_Text);
                                TreeNode.Text=_Text;
                                // _Key1 is copied as passed, so Add("A", null) gives a child whose
                                // Key1 is null while Key2 to Key9 are empty strings.
                                TreeNode.Key1=_Key1;
                                TreeNode.Key2="";
                                TreeNode.Key3="";
                                TreeNode.Key4="";
                                TreeNode.Key5="";
                                TreeNode.Key6="";
                                TreeNode.Key7="";
                                TreeNode.Key8="";
                                TreeNode.Key9="";

                                TreeNode.ID = 0;
                                TreeNode.FK = 0;
                                TreeNode.Level = 0;

                                this.Nodes.Add(TreeNode);
                                return TreeNode;

                        }

                        public virtual ctlTreeNode Add(System.String _Text,System.String _Key1,System.String _Key2)
                        {
                                ctlTreeNode TreeNode = new ctlTreeNode(_Text);
                                TreeNode.Text=_Text;
                                TreeNode.Key1=_Key1;
                                TreeNode.Key2=_Key2;
                                TreeNode.Key3="";
                                TreeNode.Key4="";
                                TreeNode.Key5="";
                                TreeNode.Key6="";
                                TreeNode.Key7="";
                                TreeNode.Key8="";
                                TreeNode.Key9="";

                                TreeNode.ID = 0;
                                TreeNode.FK = 0;
                                TreeNode.Level = 0;

                                this.Nodes.Add(TreeNode);
                                return TreeNode;

                        
                        }

                        public virtual ctlTreeNode Add(System.String _Text,System.String _Key1,System.String _Key2,System.String _Key3)
                        {
                                ctlTreeNode TreeNode = new ctlTreeNode(_Text);
                                TreeNode.Text=_Text;
                                TreeNode.Key1=_Key1;
                                TreeNode.Key2=_Key2;
                                TreeNode.Key3=_Key3;
                                TreeNode.Key4="";
                                TreeNode.Key5="";
                                TreeNode.Key6="";
                                TreeNode.Key7="";
                                TreeNode.Key8="";
                                TreeNode.Key9="";

                                TreeNode.ID = 0;
                                TreeNode.FK = 0;
                                TreeNode.Level = 0;

                                this.Nodes.Add(TreeNode);
                                return TreeNode;

                        }

                        public virtual ctlTreeNode Add(System.String _Text,System.String _Key1,System.String _Key2,System.String _Key3,System.String _Key4)
                        {
                                ctlTreeNode TreeNode = new ctlTreeNode(_Text);
                                TreeNode.Text=_Text;
                                TreeNode.Key1=_Key1;
                                TreeNode.Key2=_Key2;
                                TreeNode.Key3=_Key3;
                                // Like the constructors, each overload in this group copies the
                                // first N keys from its arguments and empties the rest. Here Key1
                                // to Key4 come from the caller and Key5 to Key9 become empty.
                                TreeNode.Key4=_Key4;
                                TreeNode.Key5="";
                                TreeNode.Key6="";
                                TreeNode.Key7="";
                                TreeNode.Key8="";
                                TreeNode.Key9="";

                                TreeNode.ID = 0;
                                TreeNode.FK = 0;
                                TreeNode.Level = 0;

                                this.Nodes.Add(TreeNode);
                                return TreeNode;
                        }

                        public virtual ctlTreeNode Add(System.String _Text,System.String _Key1,System.String _Key2,System.String _Key3,System.String _Key4,System.String _Key5)
                        {
                                ctlTreeNode TreeNode = new ctlTreeNode(_Text);
                                TreeNode.Text=_Text;
                                TreeNode.Key1=_Key1;
                                TreeNode.Key2=_Key2;
                                TreeNode.Key3=_Key3;
                                TreeNode.Key4=_Key4;
                                TreeNode.Key5=_Key5;
                                TreeNode.Key6="";
                                TreeNode.Key7="";
                                TreeNode.Key8="";
                                TreeNode.Key9="";

                                TreeNode.ID = 0;
                                TreeNode.FK = 0;
                                TreeNode.Level = 0;

                                this.Nodes.Add(TreeNode);
                                return TreeNode;

                        }

                        public virtual ctlTreeNode Add(System.String _Text,System.String _Key1,System.String _Key2,System.String _Key3,System.String _Key4,System.String _Key5,System.String _Key6)
                        {
                                ctlTreeNode TreeNode = new ctlTreeNode(_Text);
                                TreeNode.Text=_Text;
                                TreeNode.Key1=_Key1;
                                TreeNode.Key2=_Key2;
                                TreeNode.Key3=_Key3;
                                TreeNode.Key4=_Key4;
                                TreeNode.Key5=_Key5;
                                TreeNode.Key6=_Key6;
                                TreeNode.Key7="";
                                TreeNode.Key8="";
                                TreeNode.Key9="";

                                TreeNode.ID = 0;
                                TreeNode.FK = 0;
                                TreeNode.Level = 0;

                                this.Nodes.Add(TreeNode);
                                return TreeNode;

                        }

                        public virtual ctlTreeNode Add(System.String _Text,System.String _Key1,System.String _Key2,System.String _Key3,System.String _Key4,System.String _Key5,System.String _Key6,System.String _Key7)
                        {
                                ctlTreeNode TreeNode = new ctlTreeNode(_Text);
                                TreeNode.Text=_Text;
                                TreeNode.Key1=_Key1;
                                TreeNode.Key2=_Key2;
                                TreeNode.Key3=_Key3;
                                TreeNode.Key4=_Key4;
                                TreeNode.Key5=_Key5;
                                TreeNode.Key6=_Key6;
                                TreeNode.Key7=_Key7;
                                TreeNode.Key8="";
                                TreeNode.Key9="";

                                TreeNode.ID = 0;
                                TreeNode.FK = 0;
                                TreeNode.Level = 0;

                                this.Nodes.Add(TreeNode);
                                return TreeNode;

                        }

                        public virtual ctlTreeNode Add(System.String _Text,System.String _Key1,System.String _Key2,System.String _Key3,System.String _Key4,System.String _Key5,System.String _Key6,System.String _Key7,System.String _Key8)
                        {
                                ctlTreeNode TreeNode = new ctlTreeNode(_Text);
                                TreeNode.Text=_Text;
                                TreeNode.Key1=_Key1;
                                TreeNode.Key2=_Key2;
                                TreeNode.Key3=_Key3;
                                TreeNode.Key4=_Key4;
                                TreeNode.Key5=_Key5;
                                TreeNode.Key6=_Key6;
                                TreeNode.Key7=_Key7;
                                TreeNode.Key8=_Key8;
                                TreeNode.Key9="";

                                TreeNode.ID = 0;
                                TreeNode.FK = 0;
                                TreeNode.Level = 0;

                                this.Nodes.Add(TreeNode);
                                return TreeNode;

                        }

                        public virtual ctlTreeNode Add(System.String _Text,System.String _Key1,System.String _Key2,System.String _Key3,System.String _Key4,System.String _Key5,System.String _Key6,System.String _Key7,System.String _Key8,System.String _Key9)
                        {
                                ctlTreeNode TreeNode = new ctlTreeNode(_Text);
                                TreeNode.Text=_Text;
                                TreeNode.Key1=_Key1;
                                TreeNode.Key2=_Key2;
                                TreeNode.Key3=_Key3;
                                TreeNode.Key4=_Key4;
                                TreeNode.Key5=_Key5;
                                TreeNode.Key6=_Key6;
                                TreeNode.Key7=_Key7;
                                TreeNode.Key8=_Key8;
                                // With all nine keys passed, the only defaults left are the three
                                // integers. Add("A","1","2","3","4","5","6","7","8","9") gives a
                                // child with ID, FK and Level all 0.
                                TreeNode.Key9=_Key9;

                                TreeNode.ID = 0;
                                TreeNode.FK = 0;
                                TreeNode.Level = 0;

                                this.Nodes.Add(TreeNode);
                                return TreeNode;

                        }

                        public virtual ctlTreeNode Add(System.String _Text,System.String _Key1,System.String _Key2,System.String _Key3,System.String _Key4,System.String _Key5,System.String _Key6,System.String _Key7,System.String _Key8,System.String _Key9,int _ID)
                        {
                                ctlTreeNode TreeNode = new ctlTreeNode(_Text);
                                TreeNode.Text=_Text;
                                TreeNode.Key1=_Key1;
                                TreeNode.Key2=_Key2;
                                TreeNode.Key3=_Key3;
                                TreeNode.Key4=_Key4;
                                TreeNode.Key5=_Key5;
                                TreeNode.Key6=_Key6;
                                TreeNode.Key7=_Key7;
                                TreeNode.Key8=_Key8;
                                TreeNode.Key9=_Key9;

                                // _ID goes onto the child only. This node's own ID is neither read
                                // nor changed, so parent and child IDs are unrelated unless the
                                // caller passes related values.
                                TreeNode.ID = _ID;
                                TreeNode.FK = 0;
                                TreeNode.Level = 0;

                                this.Nodes.Add(TreeNode);
                                return TreeNode;

                        }


                        public virtual ctlTreeNode Add(System.String _Text,System.String _Key1,System.String _Key2,System.String _Key3,System.String _Key4,System.String _Key5,System.String _Key6,System.String _Key7,System.String _Key8,System.String _Key9, int _ID,Int32 _FK)
                        {
                                ctlTreeNode TreeNode = new ctlTreeNode(_Text);
                                TreeNode.Text=_Text;
                                TreeNode.Key1=_Key1;
                                TreeNode.Key2=_Key2;
                                TreeNode.Key3=_Key3;
                                TreeNode.Key4=_Key4;
                                TreeNode.Key5=_Key5;
                                TreeNode.Key6=_Key6;
                                TreeNode.Key7=_Key7;
                                TreeNode.Key8=_Key8;
                                TreeNode.Key9=_Key9;

                                TreeNode.ID = _ID;
                                // FK is copied as a plain number. Nothing checks that it matches
                                // the ID of this node or of any other node in the tree.
                                TreeNode.FK = _FK;
                                TreeNode.Level = 0;

                                this.Nodes.Add(TreeNode);
                                // Level is set to 0 here, so a child added with this overload
                                // reports Level 0 even when this node's Level is higher.
                                return TreeNode;

                        }


                        /// <summary>
                        /// This is the only Add overload that passes Level through. The shorter
                        /// overloads set the child's Level to 0.
                        /// </summary>
                        public virtual ctlTreeNode Add(System.String _Text,System.String _Key1,System.String _Key2,System.String _Key3,System.String _Key4,System.String _Key5,System.String _Key6,System.String _Key7,System.String _Key8,System.String _Key9, int _ID,Int32 _FK,Int32 _Level)
                        {
                                ctlTreeNode TreeNode = new ctlTreeNode(_Text);
                                TreeNode.Text=_Text;
                                TreeNode.Key1=_Key1;
                                TreeNode.Key2=_Key2;
                                TreeNode.Key3=_Key3;
                                TreeNode.Key4=_Key4;
                                TreeNode.Key5=_Key5;
                                TreeNode.Key6=_Key6;
                                TreeNode.Key7=_Key7;
                                TreeNode.Key8=_Key8;
                                TreeNode.Key9=_Key9;

                                TreeNode.ID = _ID;
                                TreeNode.FK = _FK;
                                // Example: calling Add with ID 5, FK 7 and Level 2 gives a child
                                // with ID 5, FK 7 and Level 2 at whatever depth the parent sits,
                                // because Level is copied and not computed.
                                TreeNode.Level = _Level;

                                this.Nodes.Add(TreeNode);
                                return TreeNode;

                        }

                        /// <summary>
                        /// Unlike the other overloads, this one adds the given node as a child with
                        /// the fields it already has, and this node keeps its own. It returns the
                        /// value from Nodes.Add instead of a node.
                        /// </summary>
                        public virtual System.Int32 Add(ctlTreeNode TreeNode)
                        {
                          // Example: a node built with new ctlTreeNode(...,5,7,2) and passed here
                          // keeps ID 5, FK 7 and Level 2 as a child. The argument itself goes into
                          // Nodes, not a copy, so later sets through the caller's reference change
                          // the node in the tree.
                          return this.Nodes.Add(TreeNode);

                        }


                    // Add
                    #endregion

                #endregion

                #region ExpandTOP

                    public void ExpandToTOP()
                    {
                        // A root node has no parent, so calling this on a root does nothing. The
                        // node itself is not expanded, only its ancestors.
                        if (this.Parent != null)
                        {
                            // The cast requires every ancestor to be a ctlTreeNode. A plain
                            // UltraTreeNode parent makes the cast throw.
                            this.ExpandToTOPChilds((ctlTreeNode)this.Parent);
                        }
                    }


                    /// <summary>
                    /// Recurses upward from the given node to the root. ExpandAll runs on each
                    /// ancestor, so it also expands every descendant of each ancestor, not just the
                    /// path to this node.
                    /// </summary>
                    private void ExpandToTOPChilds(ctlTreeNode _TreeNode)
                    {
                            // Each call expands the given ancestor before moving up, so the
                            // nearest ancestor is expanded first and the root last. For a node
                            // under B, under A, under root R, the calls run on B, then A, then R:
                            // three ExpandAll calls in all.
                            _TreeNode.ExpandAll();

                            // The recursion stops at the root, where Parent is null. The depth
                            // equals the node's nesting depth.
                            if (_TreeNode.Parent != null)
                            {
                                // This cast has the same requirement as the one in ExpandToTOP:
                                // every node up to the root must be a ctlTreeNode. this stays the
                                // starting node through the recursion, and only the argument moves
                                // up one Parent per call.
                                this.ExpandToTOPChilds((ctlTreeNode)_TreeNode.Parent);
                            }
                        
                    }


                #endregion


            #endregion

    }

	
}

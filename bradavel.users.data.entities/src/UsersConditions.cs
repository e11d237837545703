namespace bradavel.users.data.entities {
    /// <summary>
    /// Each property reads and writes its backing field directly with no checks, so null strings
    /// and any integer values are stored as given.
    /// </summary>
    public class UsersConditions
    {
        private int mID;
        private int mFK_User;
        private string mVector;
        private string mCondition;
        private Users mUsers;

        public int ID
        {
            get { return mID; }
            set { mID = value; }
        }

        /// <summary>
        /// Nothing here ties this key to the Users property below, and setting one leaves the other
        /// unchanged.
        /// </summary>
        public int FK_User
        {
            get { return mFK_User; }
            set { mFK_User = value; }
        }

        public string Vector
        {
            get { return mVector; }
            set { mVector = value; }
        }

        public string Condition
        {
            get { return mCondition; }
            set { mCondition = value; }
        }

        /// <summary>
        /// Declared virtual, so a derived type may override how the related Users object is
        /// returned.
        /// </summary>
        public virtual Users Users
        {
            get { return mUsers; }
            set { mUsers = value; }
        }
    }
}

namespace bradavel.users.data.entities
{
    /// <summary>
    /// A row of [_user].[Users]; only the key is mapped, the rest of the row is read through clsUser.
    /// </summary>
    public class Users
    {
        #region Properties

        public int ID { get; set; }

        #endregion
    }
}

/*
 * Lists the kinds of data connection the data layer can be set to, numbered from 0 in declaration
 * order, so SQLServer is 0 and none is 9.
 */
namespace bradavel.data.enums
{
    public class clsEnums
    {
        #region ConnectionTypes ====================================================
        public enum ConnectionTypes
        {
            SQLServer,
            SQLCE,
            SQLAzure,
            MySQL,
            ORACLE,
            Webservice,
            ProxyData,
            XMLFile,
            TCPIP,
            none
        }
        #endregion ConnectionTypes
    }
}

namespace bradavel.foundation.convert
{
    public class clsConvert
    {
        public clsConvert()
        {
        }

        /// <summary>
        /// A bool as SQL bit literal: "1" or "0".
        /// </summary>
        public string ToString(bool _Value)
        {
            return _Value ? "1" : "0";
        }
    }
}

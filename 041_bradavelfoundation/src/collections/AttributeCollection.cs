using System.Collections.Generic;

namespace bradavel.foundation.collections
{
    /// <summary>
    /// Attributes (columns) of a data object: name and .NET type name, in the order added.
    /// </summary>
    public class AttributeCollection : List<AttributeCollectionItem>
    {
        public void Add(string _AttributeName, string _AttributeType)
        {
            Add(new AttributeCollectionItem(_AttributeName, _AttributeType));
        }
    }

    public class AttributeCollectionItem
    {
        public string return_AttributeName;

        /// <summary>
        /// Full name of the .NET type, for example "System.Int32".
        /// </summary>
        public string return_AttributeType;

        public AttributeCollectionItem(string _AttributeName, string _AttributeType)
        {
            return_AttributeName = _AttributeName;
            return_AttributeType = _AttributeType;
        }
    }
}

using System.Collections.Generic;

namespace bradavel.foundation.collections
{
    /// <summary>
    /// Attributes (columns) of a data object, in the order added. Only the name is kept; callers
    /// pass the .NET type name too, for example "System.Int32".
    /// </summary>
    public class AttributeCollection : List<AttributeCollectionItem>
    {
        public void Add(string _AttributeName, string _AttributeType)
        {
            Add(new AttributeCollectionItem(_AttributeName));
        }
    }

    public class AttributeCollectionItem
    {
        public string return_AttributeName;

        public AttributeCollectionItem(string _AttributeName)
        {
            return_AttributeName = _AttributeName;
        }
    }
}

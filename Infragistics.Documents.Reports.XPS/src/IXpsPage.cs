#region Using directives

using System.Collections;
using System.Collections.Generic;

#endregion // Using directives

namespace Infragistics.Documents.Reports.XPS
{
	#region IXpsPage Interface
    /// <summary>
    /// Interface for a Xps page.
    /// </summary>
    public interface IXpsPage
    {
        #region Properties

        /// <summary>
        /// Gets the width of the page.
        /// </summary>
        float Width
        {
            // Width and Height are floats with no unit or range set by this contract, so
            // implementers define what they measure.
            get;
        }

        /// <summary>
        /// Gets the height of the page.
        /// </summary>
        float Height
        {
            get;
        }

        /// <summary>
        /// Gets the <see cref="IXpsGraphics"/> object that is bound to this page.
        /// </summary>
        IXpsGraphics Graphics
        {
            // Each page exposes its own drawing surface, and there is no setter to swap it for
            // another.
            get;
        }

        #endregion // Properties

        #region Methods

        /// <summary>
        /// Attaches a thumbnail image to the page.
        /// </summary>
        /// <param name="image">The image for the thumbnail.</param>
        void AttachThumbnail(Infragistics.Documents.Reports.Graphics.Image image);

        #endregion // Methods
    }
    #endregion // IXpsPage Interface

    #region IXpsPageCollection Interface
    /// <summary>
    /// Represents a collection of Xps pages
    /// </summary>
    public interface IXpsPageCollection : IEnumerable<IXpsPage>
    {
        #region Properties

        /// <summary>
        /// Gets the count of pages in the collection.
        /// </summary>
        int Count
        {
            // Count has only a getter here, so this contract does not let callers add or remove
            // pages.
            get;
        }

        /// <summary>
        /// Gets the page at the specified index.
        /// </summary>
        IXpsPage this[int index]
        {
            // Callers should keep the index within 0 to Count - 1, in the order the enumerator
            // yields the pages.
            get;
        }

        #endregion // Properties
    }
    #endregion // IXpsPageCollection Interface
   
}

/*
 * Looks up an image in one of three size-specific resource sets, building the resource key from
 * the image, platform, colour and size names.
 */
using System;
using System.Resources;
using System.Drawing;
using bradavel.resources;
using bradavel.resources.images;

namespace bradavel.resources
{
    public class clsResources
    {
        public clsResources()
        {
        }

        /// <summary>
        /// Each argument is lower-cased before use, so a null argument throws; the size picks the
        /// resource set and also ends the key.
        /// </summary>
        public Image GetImage(String _Image, String _Platform, String _Color, String _Size)
        {
            ResourceManager res;

            if (_Size.ToLower() == "large")
            {
                res = new ResourceManager(typeof(bradavel.resources.images.large));

                // For ("Save", "Win", "Blue", "Large") the key is "save_win_blue_large"; a key not
                // in the set gives null.
                return ((Image)res.GetObject(_Image.ToLower() + "_" + _Platform.ToLower() + "_" + _Color.ToLower() + "_" + _Size.ToLower()));
            }
            else if (_Size.ToLower() == "medium")
            {
                res = new ResourceManager(typeof(bradavel.resources.images.medium));

                return ((Image)res.GetObject(_Image.ToLower() + "_" + _Platform.ToLower() + "_" + _Color.ToLower() + "_" + _Size.ToLower()));
            }
            else if (_Size.ToLower() == "small")
            {
                res = new ResourceManager(typeof(bradavel.resources.images.small));

                return ((Image)res.GetObject(_Image.ToLower() + "_" + _Platform.ToLower() + "_" + _Color.ToLower() + "_" + _Size.ToLower()));
            }

            // Any size other than large, medium or small returns null.
            return null;
        }
    }
}

/*
 * Turns a bitmap into an icon by asking it for a native icon handle and wrapping that handle.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace bradavel.windows.convert
{
	public class clsConvert
    {


        public System.Drawing.Icon GetIconFromBitmap(Bitmap _SourceBitmap)
        {

                IntPtr _bmp = _SourceBitmap.GetHicon();

                return System.Drawing.Icon.FromHandle(_bmp);


        }


    }


}

/*
 * Declares one parameterless method returning an Image; IGetBitmap adds overloads.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

namespace IMidRange
{
    public interface IGetBitmapBase
    {
        Image GetPreviewImage();
    }
}

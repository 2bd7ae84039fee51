/*
 * Extends IGetBitmapBase with a size-taking GetPreviewImage overload and CopyToClippboard.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

namespace IMidRange
{
    public interface IGetBitmap : IGetBitmapBase
    {
        Image GetPreviewImage(Size ImageSize);
        void CopyToClippboard();
    }
}

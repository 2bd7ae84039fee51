/*
 * Offers Zoom by factor around a point, by rectangle, by two corners, or by an EZoomType.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

namespace IMidRange
{
    public interface IZoomable
    {
        void Zoom(float factor, PointF Center);
        void Zoom(RectangleF Rect);
        void Zoom(PointF Corner1, PointF Corner2);
        void Zoom(EZoomType Back);
        
    }
}

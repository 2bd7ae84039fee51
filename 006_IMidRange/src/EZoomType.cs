using System.Drawing.Drawing2D;

namespace IMidRange
{
    /// <summary>
    /// Zoom targets that reset the view instead of naming a region; Previous steps back to the
    /// prior zoom.
    /// </summary>
    public enum EZoomType
    {
        Full,
        FullX,
        FullY,
        Previous,
    }
}

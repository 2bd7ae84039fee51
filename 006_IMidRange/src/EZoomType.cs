/*
 * Names the zoom requests that IZoomable.Zoom(EZoomType) accepts: four distinct values plus
 * aliases.
 */
using System.Drawing.Drawing2D;

namespace IMidRange
{
    public enum EZoomType
    {
        Full,
        FullX,
        FullY,
        Previous,
        /// <summary>
        /// Aliases share their target's value, so one switch cannot list both.
        /// </summary>
        ZBack = Previous,
        Back = Previous,
        PreviousZoom = Previous,
        ZFullXY = Full,
        ToFit = Full,
        ZoomByXAndY = Full,
        ToFitHorizontal = FullX,
        ZoomByX = FullX,
        ZFullY = FullY,
        ToFitVertical = FullY,
        ZoomByY = FullY,
    }
}

/*
 * Holds float Max and Min bounds, which IScale inherits through IScaleBasic.
 */
using System.Drawing.Drawing2D;

namespace IMidRange
{
    public interface IScaleBasic
    {
        float Max { get; set; }
        float Min { get; set; }
    }
}

/*
 * Declares a single read-write boolean property, AutoScale, for implementers.
 */
using System.Drawing.Drawing2D;

namespace IMidRange
{
     public interface IAutoScalable
    {
        bool AutoScale { get; set; }
    }
}

/*
 * Exposes four read-only float properties describing a scale; IScale inherits all.
 */
using System.Drawing.Drawing2D;

namespace IMidRange
{
    public interface IScaleInfo
    {
        float OriginOrdinate { get; }
        float GetDY { get; }
        float Scale { get; }
        float Offset { get; }
    }
}

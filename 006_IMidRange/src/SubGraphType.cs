/*
 * Defines ScaleEnum, carried by ScaleEventArgs, and SubGraphType; each enum's final members alias
 * earlier values.
 */
using System.Drawing.Drawing2D;

namespace IMidRange
{
    public enum ScaleEnum
    {
        None,
        Max,
        Min,
        eInternalData,
        All,
        EMax = Max,
        EMin = Min
    }
    public enum SubGraphType
    {
        Unknown,
        TModule,
        TAngle,
        TReal,
        TImag,
        ComplexExactValue,
        Module = TModule,
        YX = TReal
    }
}

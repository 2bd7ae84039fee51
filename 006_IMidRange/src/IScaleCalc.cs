/*
 * Declares a float-to-float mapping, Calc, and its counterpart, CalcInv.
 */
using System.Drawing.Drawing2D;

namespace IMidRange
{
    public interface IScaleCalc
    {
        float Calc(float Value);
        float CalcInv(float Value);
    }
}

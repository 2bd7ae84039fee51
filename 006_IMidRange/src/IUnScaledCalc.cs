/*
 * Declares a double-precision pair, UCalcS and UInvCalcS, unlike float IScaleCalc.
 */
using System.Drawing.Drawing2D;

namespace IMidRange
{
    public interface IUnScaledCalc
    {
        double UCalcS(double s);
        double UInvCalcS(double s);
    }
}

/*
 * Declares separate X and Y versions of the double UCalcS/UInvCalcS pair.
 */
using System.Drawing.Drawing2D;

namespace IMidRange
{
    public interface IUnScaledXYCalc
    {
        double UCalcXS(double s);
        double UCalcYS(double s);
        double UInvCalcXS(double s);
        double UInvCalcYS(double s);
    }
}

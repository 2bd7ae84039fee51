/*
 * Declares a two-argument Reset; IScale does not inherit this interface.
 */
using System.Drawing.Drawing2D;

namespace IMidRange
{
    public interface IScaleReset
    {
        void Reset(float Max, float Min);
    }
}

/*
 * Merges four scale interfaces and adds a Reset taking data and screen bounds.
 */
using System.Drawing.Drawing2D;

namespace IMidRange
{
    public interface IScale : IScaleBasic, IScaleCalc, IScaleScreen, IScaleInfo
    {
        void Reset(float Max, float Min, float ScrMax, float ScrMin);
    }
}

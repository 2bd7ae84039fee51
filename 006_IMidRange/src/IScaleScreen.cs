/*
 * Screen getters return float, but ResetScreen takes int, so fractional bounds cannot be set.
 */
using System.Drawing.Drawing2D;

namespace IMidRange
{
    public interface IScaleScreen
    {
        float ScreenMax {get;}
        float ScreenMin {get;}
        float ScreenDY {get;}
        float ScreenOffset {get;}
        
        void ResetScreen(int ScrMax, int ScrMin);
    }
}

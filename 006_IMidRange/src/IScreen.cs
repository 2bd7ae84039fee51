/*
 * Adds a settable ScreenRectangle to the read-only DataRectangle from IDataRectangle.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

namespace IMidRange
{
    public interface IScreen : IDataRectangle
    {
        Rectangle ScreenRectangle { get; set; }
    }
}

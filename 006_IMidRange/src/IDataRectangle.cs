/*
 * Gives read-only access to an integer Rectangle; IScreen builds on it.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

namespace IMidRange
{
    public interface IDataRectangle
    {
        Rectangle DataRectangle { get; }
    }
    
}

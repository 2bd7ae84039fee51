/*
 * Declares StorageMax overloads for a float and a ComplexUndefinied, returning bool.
 */
using System;
using System.Drawing.Drawing2D;

namespace IMidRange
{
    public interface IScaleStorage
    {
        bool StorageMax(float S);
        bool StorageMax(CYSANEX.Math.ComplexUndefinied CU);
    }
}

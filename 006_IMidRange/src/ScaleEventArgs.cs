/*
 * Carries one ScaleEnum, set by the constructor, telling event handlers which scale part changed.
 */
using System;
using System.Drawing.Drawing2D;

namespace IMidRange
{
    public class ScaleEventArgs : EventArgs
    {
        public ScaleEnum ScaleChanged;
        
        public ScaleEventArgs(ScaleEnum Changed)
        {
            ScaleChanged = Changed;
        }
   } 
}

namespace IMidRange
{
    public delegate void ScaleEventHandler(object sender, ScaleEventArgs e);

    /// <summary>
    /// Raised by a scale when one of its bounds changes.
    /// </summary>
    public interface IScaleEvent
    {
        event ScaleEventHandler DataChanged;
    }
}

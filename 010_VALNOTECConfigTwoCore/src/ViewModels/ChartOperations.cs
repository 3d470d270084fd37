namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// Moves and zooms of the events history chart, along X or Y.
    /// </summary>
    public enum ChartOperations
    {
        ZoomDefaultOut,
        MoveLeftMax,
        MoveRightMax,
        MoveLeft,
        MoveRight,
        ZoomInX,
        ZoomOutX,
        ResetX,
        MoveUpMax,
        MoveDownMax,
        MoveUp,
        MoveDown,
        ZoomInY,
        ZoomOutY,
        ResetY
    }
}

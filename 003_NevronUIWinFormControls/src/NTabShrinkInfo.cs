namespace Nevron.UI.WinForm.Controls;
/// <summary>
/// This structure holds information about a NTab size.
/// </summary>
public struct NTabShrinkInfo
{
    /// <summary>
    /// Sizes along the tab strip in pixels, as used when tabs must shrink to fit.
    /// </summary>
    public int SizeToFit,
        PrefferedSize,
        CurrentSize;

    /// <summary>
    /// This static field holds an empty NTabShrinkInfo.
    /// </summary>
    public static NTabShrinkInfo Empty;

    /// <summary>
    /// Constructs a NTabShrinkInfo with a given size to fit, 
    /// preffered size and current size values.
    /// </summary>
    public NTabShrinkInfo(
        int sizeToFit, 
        int prefferedSize, 
        int currSize)
    {
        this.SizeToFit = sizeToFit;
        this.PrefferedSize = prefferedSize;
        this.CurrentSize = currSize;
    }
}

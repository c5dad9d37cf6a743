namespace MilaBex.Controls
{
    /// <summary>
    /// Allows Inline Message Box To Provide A Response (Yes / No)
    /// </summary>
    /// <param name="val">Response Value</param>
    public delegate void MessageBoxResponse(string val);
}

namespace MilaBex.Controls
{
    /// <summary>
    /// Valid Options In Which SWPlainPanel Can Be Manipulated
    /// </summary>
    public enum PanelStateOptions
    {
        /// <summary>
        /// Collapsed is 0, so it is the default for an unset field.
        /// </summary>
        Collapsed,  //Panel Is Collapsed
        Expanded    //Panel Is Expanded
    }
}

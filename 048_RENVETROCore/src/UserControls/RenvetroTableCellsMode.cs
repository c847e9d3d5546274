namespace RENVETRO.Core.UserControls;

/// <summary>
/// Switches <see cref="RenvetroTable"/> container styling between body rows and header rows.
/// </summary>
public enum RenvetroTableCellsMode
{
    /// <summary>
    /// Plain background; rows separated by a 1px border.
    /// </summary>
    Body,

    /// <summary>
    /// Header background; cells show a circular per-column divider.
    /// </summary>
    Header
}

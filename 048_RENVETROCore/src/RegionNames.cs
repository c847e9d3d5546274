/*
 * Four region name constants, each holding its own identifier as its string value.
 */
namespace RENVETRO.Core;

public static class RegionNames
{
  public const string ToolbarRegion = nameof(ToolbarRegion);
  public const string TreeRegion = nameof(TreeRegion);
  public const string NavigateRegion = nameof(NavigateRegion);
  public const string ContentRegion = nameof(ContentRegion);
}

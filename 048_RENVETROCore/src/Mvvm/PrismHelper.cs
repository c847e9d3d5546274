/*
 * Shows the non-modal dialog registered as "TestConnectionFailed" with a fixed error title and
 * message, ignoring its result.
 */
using Prism.Services.Dialogs;

namespace RENVETRO.Core.Mvvm;

public static class PrismHelper
{
  public static void ShowDeviceCreationImpossibleMessage(IDialogService dialogService)
  {
    dialogService.Show("TestConnectionFailed",
      new DialogParameters
      {
        { "message", "Connection failed" },
        { "title", "Error" }
      },
      _ => { });
  }
}

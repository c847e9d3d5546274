/*
 * Two enums that select column alignment and fill order.
 */
namespace RENVETRO.Core.Controls.Panels;

public enum FlexColumnAlignment { Left, Stretch }
public enum FlexFillDirection { Row, Column }

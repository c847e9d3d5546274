/*
 * Prism pub-sub event that carries no payload.
 */
namespace RENVETRO.Core.Messages;

using Prism.Events;

public sealed class ApplicationExitEvent : PubSubEvent
{
}

/*
 * Base for types ordered by a subclass rule: the same reference compares equal, null sorts before
 * any instance, other values go to CompareDelegate, and non-T objects are rejected.
 */
namespace RENVETRO.Core.Helpers;

public abstract class ComparableObject<T> : IComparable<T>, IComparable
{
  public int CompareTo(T other)
  {
    if (ReferenceEquals(this, other))
      return 0;

    return other is null ? 1 : CompareDelegate(other);
  }

  public int CompareTo(object obj)
  {
    switch (obj)
    {
      case null:
        return 1;
      case var _ when ReferenceEquals(this, obj):
        return 0;
      case T t:
        return CompareTo(t);
      default:
        throw new ArgumentException("Object must be of type T");
    }
  }

  protected abstract int CompareDelegate(T other);
}

/*
 * Keeps a snapshot of one value, read through a getter and written back through a setter. Store
 * captures the snapshot and IsDirty compares a value against it. Revert writes the snapshot back
 * and holds IsReverting true meanwhile, so code behind the setter can tell a revert from an edit.
 */
namespace RENVETRO.Core.Helpers;

using System;
using System.Collections.Generic;

public sealed class RevertAction<T> : IRevertAction
{
    private readonly Func<T> _getter;
    private readonly Action<T> _setter;
    private readonly Func<T, T, bool> _equalityComparer;

    private T _originalValue;

    public RevertAction(Func<T> getter, Action<T> setter, Func<T, T, bool> equalityComparer = null)
    {
        this._getter = getter;
        this._setter = setter;
        // Without a comparer, EqualityComparer<T>.Default decides equality.
        this._equalityComparer = equalityComparer ?? EqualityComparer<T>.Default.Equals;
    }

    public bool HasOriginalValue { get; private set; }

    public bool IsReverting { get; private set; }

    public void Store()
    {
        this._originalValue = this._getter();

        this.HasOriginalValue = true;
    }

    public void Revert()
    {
        // IsReverting is true only for the duration of the setter call.
        this.IsReverting = true;
        this._setter(this._originalValue);
        this.IsReverting = false;
    }

    public bool IsDirty(T currentValue)
    {
        // Before Store has run, nothing counts as dirty.
        return this.HasOriginalValue && !this._equalityComparer(currentValue, this._originalValue);
    }
}

/*
 * Base view model that implements INotifyDataErrorInfo over a dictionary from property name to
 * error list. Each SetProperty call that really changes a value validates that property again
 * through the overridable GetPropertyErrors. A non-empty result is stored and an empty one removes
 * the entry. Each update raises ErrorsChanged for that property, and HasErrors is notified when
 * the overall state changes. Derived classes override GetPropertyErrors or call SetErrors,
 * ClearErrors and ClearAllErrors directly.
 */
namespace RENVETRO.Core.Mvvm;

using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Runtime.CompilerServices;
using Prism.Mvvm;

public abstract class ValidatableViewModelBase : BindableBase, INotifyDataErrorInfo
{
    /// <summary>
    /// Keys are ordinal, so "Name" and "name" are separate entries. Empty lists are never stored,
    /// which lets HasErrors simply count entries.
    /// </summary>
    private readonly Dictionary<string, IReadOnlyList<string>> _errors = new(StringComparer.Ordinal);

    public event EventHandler<DataErrorsChangedEventArgs> ErrorsChanged;

    public bool HasErrors => this._errors.Count > 0;

    public IEnumerable GetErrors(string propertyName)
    {
        if (string.IsNullOrEmpty(propertyName))
        {
            // A null or empty name returns the errors of every property together.
            return this._errors.SelectMany(static e => e.Value);
        }

        return this._errors.TryGetValue(propertyName, out var errors) ? errors : [];
    }

    protected override bool SetProperty<T>(ref T storage, T value, [CallerMemberName] string propertyName = null)
    {
        var changed = base.SetProperty(ref storage, value, propertyName);
        // An unchanged value skips validation entirely.
        if (!changed)
        {
            return false;
        }

        this.ValidateProperty(propertyName);

        return true;
    }

    protected virtual IReadOnlyList<string> GetPropertyErrors(string propertyName)
    {
        return [];
    }

    protected void ValidateProperty(string propertyName)
    {
        if (string.IsNullOrWhiteSpace(propertyName))
        {
            return;
        }

        var errors = this.GetPropertyErrors(propertyName);
        // An empty result removes any stored entry; ClearErrors raises nothing if there was none.
        if (errors.Count == 0)
        {
            this.ClearErrors(propertyName);
            return;
        }

        this.SetErrors(propertyName, errors);
    }

    protected void SetErrors(string propertyName, IReadOnlyList<string> errors)
    {
        // Captured before the update so HasErrors is notified only on a flip. For example, a
        // second property gaining errors while a first already has some raises no HasErrors
        // change.
        var previouslyHasErrors = this.HasErrors;

        if (errors.Count > 0)
        {
            this._errors[propertyName] = errors;
        }
        else
        {
            this._errors.Remove(propertyName);
        }

        // Raised even when errors is empty and the property had no entry.
        this.ErrorsChanged?.Invoke(this, new DataErrorsChangedEventArgs(propertyName));

        if (previouslyHasErrors != this.HasErrors)
        {
            this.RaisePropertyChanged(nameof(this.HasErrors));
        }
    }

    protected void ClearErrors(string propertyName)
    {
        // Nothing is raised when the property had no stored errors.
        if (!this._errors.Remove(propertyName))
        {
            return;
        }

        this.ErrorsChanged?.Invoke(this, new DataErrorsChangedEventArgs(propertyName));
        // Raised even when other properties still have errors and HasErrors stays true.
        this.RaisePropertyChanged(nameof(this.HasErrors));
    }

    protected void ClearAllErrors()
    {
        if (this._errors.Count == 0)
        {
            return;
        }

        // The keys are copied before Clear so each cleared property can still be announced.
        var properties = this._errors.Keys.ToList();
        this._errors.Clear();

        foreach (var propertyName in properties)
        {
            this.ErrorsChanged?.Invoke(this, new DataErrorsChangedEventArgs(propertyName));
        }

        this.RaisePropertyChanged(nameof(this.HasErrors));
    }
}

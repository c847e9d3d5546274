/*
 * Attribute that tags a class with one or more union tag strings.
 */
namespace RENVETRO.Core.Infrastructure.Attributes;

using System;

[AttributeUsage(AttributeTargets.Class, AllowMultiple = true)]
public sealed class UnionTagAttribute(string unionTag) : Attribute
{
    public string UnionTag { get; } = unionTag;
}

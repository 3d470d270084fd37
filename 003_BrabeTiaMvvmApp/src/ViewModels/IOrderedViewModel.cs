/*
 * Exposes a Reorder event; the generic form adds a covariant OrderKey of type T.
 */
using System;

namespace BrabeTia.MvvmApp.ViewModels
{
    public interface IOrderedViewModel
    {
        event Action Reorder;
    }

    public interface IOrderedViewModel<out T> : IOrderedViewModel
    {
        T OrderKey { get; }
    }
}

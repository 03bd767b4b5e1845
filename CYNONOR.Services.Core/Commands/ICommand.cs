using System;

namespace CYNONOR.Services.Core.Commands
{
    /// <summary>
    /// This interface specifies the methods found in a command object. Command objects
    /// implement logic, such as Validate or Execute, and the logic is used
    /// by command processors.
    /// </summary>
    /// <typeparam name="TIn">Object type of the input</typeparam>
    /// <typeparam name="TOut">Object type of the output</typeparam>
    public interface ICommand<TIn, TOut>
    {
        /// <summary>
        /// CanExecute lets a processor check the input before calling Execute; whether Execute may
        /// be called anyway depends on the implementation.
        /// </summary>
        bool CanExecute(TIn Input);
        TOut Execute(TIn Input);
    }
}

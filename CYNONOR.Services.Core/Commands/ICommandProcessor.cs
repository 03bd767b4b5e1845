namespace CYNONOR.Services.Core.Commands
{
    /// <summary>
    /// This interface specifies the methods found in a command processor. Command processors
    /// execute ICommand objects against input and return the result. Much of our service
    /// logic is implemented as command objects.
    /// </summary>
    public interface ICommandProcessor
    {
        /// <summary>
        /// The generic types are given per call, so the processor itself picks which command
        /// handles a given input and output pair.
        /// </summary>
        TOut Process<TIn, TOut>(TIn Input);
    }
}

/*
 * Resolves the ICommand registered for an input and output type pair, asks it whether it accepts
 * the input, and runs it only then.
 */
using CYNONOR.Services.Core.Commands;
using CYNONOR.Services.Core.Model;
using StructureMap;

namespace CYNONOR.Services.WCF.Commands
{
    /// <summary>
    /// Runs the container's ICommand for each input and output pair.
    /// </summary>
    public class CommandProcessor : ICommandProcessor
    {
        private readonly IContainer _container;

        public CommandProcessor(IContainer Container)
        {
            _container = Container;
        }

        public TOut Process<TIn, TOut>(TIn Input)
        {
            var command = _container.GetInstance<ICommand<TIn, TOut>>();
            // A rejected input becomes a ClientException; for a TIn named Foo the message is "The
            // Foo cannot be processed.", which ServiceOperationInvoker sends back with status 400.
            if (!command.CanExecute(Input))
            {
                throw new ClientException(string.Format("The {0} cannot be processed.", typeof(TIn).Name));
            }
            return command.Execute(Input);
        }
    }
}

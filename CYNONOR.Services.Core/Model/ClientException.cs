/*
 * Exception type that carries only a message and is marked serializable.
 */
using System;

namespace CYNONOR.Services.Core.Model
{    
    [Serializable]
    public class ClientException : Exception
    {
        public ClientException(string Message) : base(Message) { }
    }
}

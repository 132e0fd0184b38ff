/*
 * Says whether integrated entities are required and lists their definitions keyed by name.
 */
using System.Collections.Generic;

namespace Evdavia.NET.Integration.Interfaces
{
    public interface IRequireEntites
    {
        bool Required { get; }
        Dictionary<string, IEntitySpecifier> EntityDefinitions { get; }
    }
}

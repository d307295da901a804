/*
 * An entity store that forwards calls to a store chosen by partition name, with a default fallback
 * store.
 */
using System.Text.RegularExpressions;

namespace LoungeRepo.Contracts.EntityStore
{
    public interface IDispatcherEntityStore : IEntityStore
    {
        void RegisterDefaultPartitionEntityStore(IEntityStore partitionEntityStore);

        void RegisterPartitionEntityStore(Regex partitionNamePattern, IEntityStore partitionEntityStore);
    }
}

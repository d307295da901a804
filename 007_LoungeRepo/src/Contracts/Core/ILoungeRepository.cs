/*
 * Declares the repository facade: storing an object graph under a given id and optional partition,
 * or under the identity an entity root supplies; loading and deleting by id and partition; listing
 * instances of a type; and routing partitions to entity stores by pattern or by folder path.
 */
using System;
using System.Collections.Generic;
using LoungeRepo.Contracts.EntityStore;
using System.Text.RegularExpressions;

namespace LoungeRepo.Contracts.Core
{
    public interface ILoungeRepository : IDisposable
    {
        void Store(object nonEntityRoot, string id);

        void Store(object nonEntityRoot, string id, string partition);

        void Store(object entityRoot);

        T Load<T>(string id);

        T Load<T>(string id, string partition);

        object Load(String id, String partition);

        void Delete(string id);

        void Delete(string id, string partition);

        IEnumerable<T> GetExtent<T>();

        string RootFolderPath { get; }
    
        void RegisterPartitionEntityStore(String partitionPattern, String partitionPath);

        void RegisterPartitionEntityStore(String partitionPattern, IEntityStore partitionEntityStore);

        void RegisterPartitionEntityStore(Regex partitionRegex, IEntityStore partitionEntityStore);
    }
}

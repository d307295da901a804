/*
 * An entity's id, partition and serialized content as a stream.
 */
using System.IO;

namespace LoungeRepo.Contracts.EntityStore
{
    public interface IStreamedEntity
    {
        string Id { get; }
        string Partition { get; }
        Stream Blob { get; }
    }
}

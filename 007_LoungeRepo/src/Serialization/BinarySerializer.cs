/*
 * Serializes a normalized entity with BinaryFormatter into an in-memory stream tagged with the
 * entity's id and partition. It reads the entity back from a streamed entity's blob.
 */
using LoungeRepo.Contracts.Core;
using LoungeRepo.Contracts.Normalizer;
using LoungeRepo.Contracts.Serialization;
using LoungeRepo.Contracts.EntityStore;
using System.IO;

namespace LoungeRepo.Serialization
{
    public class BinarySerializer : INormalizedEntitySerializer
    {
        public IStreamedEntity Serialize(INormalizedEntity entity)
        {
            var stream = new StreamedNormalizedEntity
            {
                Id = entity.Id,
                Partition = entity.Partition,
                Blob = new MemoryStream()
            };

            var formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
            formatter.Serialize(stream.Blob, entity);
            // Rewinding lets a store or Deserialize read the blob from its first byte.
            stream.Blob.Seek(0, SeekOrigin.Begin);

            return stream;
        }

        public INormalizedEntity Deserialize(IStreamedEntity stream)
        {
            var formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter();
            // Reads from the blob's current position, so the stream must already sit at the
            // serialized data.
            return (INormalizedEntity)formatter.Deserialize(stream.Blob);
        }
    }
}

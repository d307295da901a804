/*
 * Converts normalized entities to streamed entities for storage, and back again.
 */
using LoungeRepo.Contracts.Normalizer;
using LoungeRepo.Contracts.EntityStore;

namespace LoungeRepo.Contracts.Serialization
{
    public interface INormalizedEntitySerializer
    {
        IStreamedEntity Serialize(INormalizedEntity entity);
        INormalizedEntity Deserialize(IStreamedEntity stream);
    }
}

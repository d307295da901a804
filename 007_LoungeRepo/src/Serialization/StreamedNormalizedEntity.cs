/*
 * Carries an entity's id and partition together with its content as a stream, all settable by
 * callers.
 */
using System.IO;
using LoungeRepo.Contracts.EntityStore;

namespace LoungeRepo.Serialization
{
    internal class StreamedNormalizedEntity : IStreamedEntity
    {
        public string Id { get; set; }
        public string Partition { get; set; }
        public Stream Blob { get; set; }
    }
}

/*
 * Carries an entity's id and partition alongside an in-memory blob exposed as a plain Stream.
 */
using System.IO;
using LoungeRepo.Contracts.EntityStore;

namespace LoungeRepo.EntityStore
{
    internal class ReadWriteStreamedEntity: IStreamedEntity 
    {
        public string Id { get; set; }

        public string Partition { get; set; }

        public Stream Blob
        {
            get { return blob; }
        }

        /// <summary>
        /// Readonly, so Blob always returns this same stream.
        /// </summary>
        private readonly MemoryStream blob = new MemoryStream();
    }
}

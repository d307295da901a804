/*
 * Copies an entity's blob into a file whose path is built from the escaped partition and id, and
 * reads it back into a new in-memory entity. Both Store and Load rewind the blob, so the whole
 * content is written and the caller reads from the start.
 */
using System;
using System.IO;
using LoungeRepo.Contracts.EntityStore;

namespace LoungeRepo.EntityStore
{
    /// <summary>
    /// One file per entity: FolderPath/partition/id.entity, the partition "" directly in FolderPath.
    /// Each file is opened and closed within the call.
    /// </summary>
    internal class FileEntityStore : IEntityStore
    {
        internal const string FILE_EXTENSION = ".entity";

        public FileEntityStore(string folderPath)
        {
            FolderPath = folderPath;
        }

        public string FolderPath { get; private set; }

        public void Store(IStreamedEntity streamedEntity)
        {
            var filePath = GetFilePath(streamedEntity.Id, streamedEntity.Partition);
            // CreateDirectory does nothing when the folder exists, so the first entity of a
            // partition creates that partition's folder.
            Directory.CreateDirectory(Path.GetDirectoryName(filePath));
            // CopyTo copies from the current position, so without this rewind a blob left at its
            // end by the serializer would write an empty file.
            streamedEntity.Blob.Seek(0, SeekOrigin.Begin);
            // File.Create truncates an existing file, so storing the same id again replaces its
            // content.
            using (var file = File.Create(filePath))
                streamedEntity.Blob.CopyTo(file);
        }

        public IStreamedEntity Load(string id, string partition)
        {
            var filePath = GetFilePath(id, partition);
            if (!File.Exists(filePath))
                throw new EntityStoreException(String.Format("No entity '{0}' stored in partition '{1}'!", id, partition));

            var streamedEntity = new ReadWriteStreamedEntity { Id = id, Partition = partition };
            using (var file = File.OpenRead(filePath))
                file.CopyTo(streamedEntity.Blob);
            // Rewound so the deserializer reads from the first byte.
            streamedEntity.Blob.Seek(0, SeekOrigin.Begin);
            return streamedEntity;
        }

        public void Delete(string id, string partition)
        {
            // File.Delete does nothing for a missing file in an existing folder, but throws
            // DirectoryNotFoundException when the partition folder is missing.
            File.Delete(GetFilePath(id, partition));
        }

        public void Dispose() { }

        private string GetFilePath(string id, string partition)
        {
            // Escaping keeps path characters inside one name, e.g. id "a/b" becomes
            // "a%2Fb.entity". The empty partition stays empty, so Path.Combine puts those files
            // directly in FolderPath, and PrefetchAllEntities unescapes both parts again.
            return Path.Combine(FolderPath, Uri.EscapeDataString(partition), Uri.EscapeDataString(id) + FILE_EXTENSION);
        }
    }
}

using System;
using System.IO;
using LoungeRepo.Contracts.Core;
using LoungeRepo.EntityStore;

namespace LoungeRepo.Core.Extensions
{
    public static class LoungeRepositoryExtensions
    {
        /// <summary>
        /// Loads every entity stored under the repository's folder into its cache, so that
        /// GetExtent covers the whole folder.
        /// </summary>
        public static void PrefetchAllEntities(this ILoungeRepository repository)
        {
            foreach (var filePath in Directory.GetFiles(repository.RootFolderPath, "*" + FileEntityStore.FILE_EXTENSION, SearchOption.AllDirectories))
            {
                var folder = Path.GetDirectoryName(filePath).Substring(repository.RootFolderPath.TrimEnd(Path.DirectorySeparatorChar).Length).TrimStart(Path.DirectorySeparatorChar);
                repository.Load(Uri.UnescapeDataString(Path.GetFileNameWithoutExtension(filePath)), Uri.UnescapeDataString(folder));
            }
        }
    }
}

/*
 * Serializable holder pairing an arbitrary object with a freely settable id and partition, so it
 * satisfies the identity interface.
 */
using LoungeRepo.Contracts.Core;

namespace LoungeRepo.DataStructures {
    [System.Serializable]
    class WrapperEntity : ILoungeRepoEntityIdentity {
        public string Id { get; set; }
        public string Partition { get; set; }
        public object NonEntityObject { get; set; }
    }
}

/*
 * Serializable exception for normalizer failures, with a message-only constructor and one that
 * also wraps an inner exception.
 */
using System;

namespace LoungeRepo.Contracts.Normalizer {
    [Serializable]
    public class NormalizerException : Exception {
        public NormalizerException(string message)
            : base(message) {
        }
        public NormalizerException(string message, Exception innerException)
            : base(message, innerException) {
        }
    }
}

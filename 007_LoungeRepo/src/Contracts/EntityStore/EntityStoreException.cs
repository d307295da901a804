/*
 * Serializable exception for entity store failures, raised with a message alone or with an
 * underlying exception kept as its cause.
 */
using System;

namespace LoungeRepo.Contracts.EntityStore {

    [Serializable]
    public class EntityStoreException : Exception {
        
            public EntityStoreException(string message)
            : base(message) {  
            }  
            public EntityStoreException(string message, Exception innerException)
                : base(message, innerException) {   
            }


    }
}

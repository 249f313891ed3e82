' Declares an empty business class importing the entity and data-access tiers.
Imports EntityTier
Imports DataAccessTier

Public Class ImageIconBus

End Class

' Abstract graph base that adds a vertex declaration to the inherited buffer fields.
Imports Microsoft
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Public MustInherit Class D3DAvancedGraphBase
    Inherits CYSANEX.Test.D3DgraphBase


    Protected decl As VertexDeclaration

End Class

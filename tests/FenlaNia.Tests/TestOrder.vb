' The extension keeps one application (ETHelperFunctions.m_App), one chosen surface and one log
' file for all its parts, as in ArcMap: the test classes run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

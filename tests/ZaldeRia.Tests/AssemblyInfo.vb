' The host stand-in and the add-in keep shared state (one application, as in one ArcMap session): tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

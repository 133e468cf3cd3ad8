' One Outlook at a time: the add-in's state is shared, as in the one Outlook process it runs in.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Placeholder for the CoRun macro for CorelDRAW (version 12); stands in for the maker's file.

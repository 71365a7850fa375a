Placeholder for the CoRun macro for CorelDRAW (version 11); stands in for the maker's file.

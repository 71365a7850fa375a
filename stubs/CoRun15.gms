Placeholder for the CoRun macro for CorelDRAW (version 15); stands in for the maker's file.

Placeholder for the CoRun macro for CorelDRAW (version 14); stands in for the maker's file.
